' Measures how often GetRate is called per second and smooths that count through an AvgBuilder in
' the chosen mode. Each call increments a counter. Once a one-second window ends, the counter
' becomes the current rate and restarts from zero.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper.Constants

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()>
Public Class Rate
    Implements IDisposableEx

    Private _avgBuilder As IAvgBuilder
    Private _date As Date
    Private _rate As Integer
    Private _counter As Integer

    Public Sub New(ByVal avgMode As AvgMode, Optional ByVal interval As Integer = 210)
        _avgBuilder = New AvgBuilder(avgMode, interval)
    End Sub

    Public Function GetRate() As Double

        _counter += 1

        ' Example: the first call raises the counter to 1 and finds the window unset, so the rate
        ' becomes 1 and the counter 0. If 29 more calls follow within the second, the first call
        ' after it reports 30.
        If _date = EmptyDate OrElse Now > _date Then
            _date = Now.AddMilliseconds(1000)
            _rate = _counter
            _counter = 0
        End If

        ' Every call feeds the latest one-second count to the averager, even when the count has
        ' not changed since the previous call.
        Return _avgBuilder.GetAvg(_rate)

    End Function

    Public Shared Function EstimatedTimeToString(ByVal totalBytesToReceive As Long, ByVal bytesReceived As Long, ByVal rate As Integer) As String
        Return DALDATOR.Framework.Core.Basics.EstimatedTimeToString(totalBytesToReceive, bytesReceived, rate)
    End Function

    Dim _vIsDisposed As Boolean
    Public ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            IsDisposed = _vIsDisposed
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If _vIsDisposed Then Exit Sub
        If disposing Then
            ' Disposes the AvgBuilder created in the constructor.
            If _avgBuilder IsNot Nothing Then _avgBuilder.Dispose()
            _avgBuilder = Nothing
        End If
        _vIsDisposed = True
    End Sub

    Overloads Sub Dispose() Implements IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
