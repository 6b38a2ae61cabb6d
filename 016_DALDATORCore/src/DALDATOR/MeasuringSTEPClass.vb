' Measures the elapsed time of a step with a Stopwatch while recording wall-clock start and stop
' times. Start and Stop can be repeated to accumulate time, and Reset zeroes the measurement.
' Every date is taken from the overridable Now, so a subclass can supply its own clock. Duration
' in milliseconds is also what ToString shows.
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs

Namespace Global.DALDATOR
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Class MeasuringSTEPClass

    Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region ' Constructors

#Region " MeasuringSTEP "

    Public Sub SetMeasuringSTEPImpl(ByVal value As DALDATOR.Core.INTERFACEs.IMeasuringSTEP) Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.SetMeasuringSTEPImpl
    End Sub

#Region " Start "

    Public Overridable Sub Start() Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.Start
        ' The start date is recorded only while no time has accumulated, so Start after Stop
        ' resumes the same sample without moving SampleStartDate. A previous run shorter than 1 ms
        ' still reads 0 and does move it.
        If Duration = CType(0, Int64) Then
            _vStartDate = Now
        End If

        _vStopwatch.Start()
    End Sub

    Private _vStopwatch As New Stopwatch

    Private _vStartDate As DateTime
    Private _vEndDate As DateTime

#End Region ' Start


#Region " Stop "

    Public Overridable Sub [Stop]() Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.Stop

        ' The end date is written on every Stop, even one without a matching Start.
        _vEndDate = Now

        _vStopwatch.Stop()

    End Sub

#End Region ' Stop


#Region " Reset "

    Public Sub Reset() Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.Reset

        ' Stopwatch.Reset also stops a running stopwatch, so afterwards Duration is 0 and the next
        ' Start records a fresh start date.
        _vStopwatch.Reset()

        _vStartDate = Now
        _vEndDate = Now
    End Sub

#End Region ' Reset

#Region " ToString "

    Public Overrides Function ToString() As String
        Return Me.Duration.ToString
    End Function

#End Region ' ToString

#Region " Now "

    <System.ComponentModel.Browsable(False)> _
     Public Overridable ReadOnly Property Now() As DateTime Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.Now
        Get
            Return DateTime.Now
        End Get
    End Property


#End Region ' Now

#Region " SampleStartDate "

    Public Overridable ReadOnly Property SampleStartDate() As DateTime Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.SampleStartDate
        Get
            Return _vStartDate
        End Get
    End Property


#End Region ' SampleStartDate

#Region " SampleStopDate "

    Public Overridable ReadOnly Property SampleStopDate() As DateTime Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.SampleStopDate
        Get
            ' While running, the stop date tracks the current time, so SampleStopDate minus
            ' SampleStartDate grows with the measurement.
            If _vStopwatch.IsRunning Then Return Now

            Return _vEndDate
        End Get
    End Property

#End Region ' SampleStopDate


#Region " Duration "
    Public Overridable ReadOnly Property [Duration]() As Long Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.Duration
        Get
            ' Only whole milliseconds are kept, e.g. 1.9 ms of accumulated time reads 1.
            Return _vStopwatch.ElapsedMilliseconds
        End Get
    End Property

#End Region ' Duration

#Region " DALDATORMeasuringSTEPClass "

    ''' <summary>
    ''' MeasuringSTEPImpl
    ''' </summary>
    Public ReadOnly Property DALDATORMeasuringSTEPClass() As IMeasuringSTEP
        Get
            Return Me
        End Get
    End Property

#End Region ' DALDATORMeasuringSTEPClass

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MeasuringSTEPImpl() As IMeasuringSTEP Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.MeasuringSTEPImpl
        Get
            Return Me
        End Get
    End Property


#End Region ' MeasuringSTEP

#Region " IsDisposed "

    Private _vIsDisposed As Boolean

    <System.ComponentModel.Browsable(False)> _
    Public Overridable ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IMeasuringSTEP.IsDisposed
        Get
            Return _vIsDisposed
        End Get
    End Property

#End Region ' IsDisposed

#Region " IDisposable "

    ''' <summary>
    ''' Releases the system resources used by this object when disposing is true.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        Do
            If _vIsDisposed Then Exit Do

            Do
                If Not disposing Then Exit Do


                Exit Do
            Loop

            Exit Do
        Loop

        ' No resources are held; disposal only sets the flag reported by IsDisposed.
        _vIsDisposed = True

    End Sub

    ''' <summary>
    ''' Releases all system resources used by this object.
    ''' </summary>
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub


#End Region ' IDisposable


End Class
End Namespace
