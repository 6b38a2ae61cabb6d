' Measures the running time of a step with a Stopwatch and records wall-clock start and stop dates
' alongside it. Start keeps the first start date while the accumulated Duration is non-zero, so
' Stop and Start pairs add up into one duration. Reset zeroes the stopwatch and sets both dates to
' now. Dates come from the overridable Now property, and both interface accessors return this
' instance.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel
Imports System.Diagnostics

Namespace Classes

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class MeasuringSTEP
    Implements IMeasuringSTEP


    Private _vStopwatch As New Stopwatch

    Private _vStartDate As Date
    Private _vEndDate As Date


    Private _vIsDisposed As Boolean


    ''' <summary>
    ''' Does nothing, because MeasuringSTEPImpl always returns this instance.
    ''' </summary>
    Public Sub SetMeasuringSTEPImpl(ByVal value As IMeasuringSTEP) Implements IMeasuringSTEP.SetMeasuringSTEPImpl
    End Sub

    Overridable Sub Start() Implements IMeasuringSTEPFunction.Start

        ' Duration is 0 only before the first whole millisecond or after Reset, so restarting
        ' after a pause keeps the first start date. Example: run 300 ms, Stop, then Start again:
        ' the start date is unchanged and Duration continues from 300. A run shorter than 1 ms
        ' does get a new start date.
        If Duration = 0 Then _vStartDate = Now
        _vStopwatch.Start()

    End Sub

    Overridable Sub [Stop]() Implements IMeasuringSTEPFunction.Stop
        _vEndDate = Now
        _vStopwatch.Stop()
    End Sub

    Sub Reset() Implements IMeasuringSTEPFunction.Reset

        _vStopwatch.Reset()
        _vStartDate = Now
        _vEndDate = Now

    End Sub


    Public Overrides Function ToString() As String
        Return Duration.ToString
    End Function


    <Browsable(False)>
    Overridable ReadOnly Property Now() As Date Implements IMeasuringSTEP.Now
        Get
            Return Date.Now
        End Get
    End Property

    Overridable ReadOnly Property SampleStartDate As Date Implements IMeasuringSTEPProperty.SampleStartDate
        Get
            Return _vStartDate
        End Get

    End Property

    Overridable ReadOnly Property SampleStopDate As Date Implements IMeasuringSTEPProperty.SampleStopDate
        Get
            ' While running, the stop date tracks the current time; after Stop it holds the time
            ' of the last Stop.
            If _vStopwatch.IsRunning Then Return Now
            Return _vEndDate
        End Get

    End Property

    Overridable ReadOnly Property Duration As Long Implements IMeasuringSTEPProperty.Duration
        Get
            Return _vStopwatch.ElapsedMilliseconds
        End Get

    End Property


#Region "Properties IMeasuringSTEP"

    <Browsable(False)>
    Public ReadOnly Property DALDATORMeasuringSTEPClass As IMeasuringSTEP
        Get
            Return Me
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property MeasuringSTEPImpl() As IMeasuringSTEP Implements IMeasuringSTEP.MeasuringSTEPImpl
        Get
            Return Me
        End Get
    End Property


#End Region

#Region "IDisposable Support"

    <Browsable(False)>
    Overridable ReadOnly Property IsDisposed() As Boolean Implements IMeasuringSTEP.IsDisposed
        Get
            Return _vIsDisposed
        End Get
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _vIsDisposed Then
            If disposing Then
            End If
        End If
        ' Only sets the flag; the Stopwatch holds nothing that needs releasing.
        _vIsDisposed = True
    End Sub

    Overridable Sub Dispose() Implements IDisposable.Dispose

        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(ByVal disposing As Boolean) oben ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
