' Measures how often GetRate is called per time window and smooths that count with an AvgBuilder.
' Every call bumps a counter. When the window of Helper.Constants.MillisecondProSecond
' milliseconds ends, the count becomes the held rate and the counter restarts. Each call feeds the
' held rate to the averager.
Option Infer Off
Option Explicit On 

Imports DALDATOR.Core.Interfaces
Imports DALDATOR.Core.Enums

Namespace Classes
<DebuggerNonUserCode()>
Public Class Rate
    Implements IDisposableEx

    Private _avgBuilder As IAvgBuilder
    Private _date As Date
    Private _rate As Int32
    Private _counter As Int32
    Public Sub New(ByVal avgMode As AvgMode, Optional ByVal interval As Int32 = 210)
        _avgBuilder = New AvgBuilder(avgMode, interval)
    End Sub

    Public Function GetRate() As Double
        _counter += 1
        ' The stored count includes the call that closes the window. The first call, with an empty
        ' date, sets the rate to 1.
        If _date = Helper.Constants.EmptyDate OrElse Date.Now > _date Then
            _date = Date.Now.AddMilliseconds(Helper.Constants.MillisecondProSecond)
            _rate = _counter
            _counter = 0
        End If

        Return _avgBuilder.GetAvg(_rate)
    End Function

    Public Shared Function EstimatedTimeToString(ByVal totalBytesToReceive As Int64, ByVal bytesReceived As Int64, ByVal rate As Int32) As String
        Return Basics.EstimatedTimeToString(totalBytesToReceive, bytesReceived, rate)
    End Function

    Private _vIsDisposed As Boolean
    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _vIsDisposed
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _vIsDisposed Then
            If disposing Then
                If Not _avgBuilder Is Nothing Then _avgBuilder.Dispose()
                _avgBuilder = Nothing
            End If
        End If
        _vIsDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
