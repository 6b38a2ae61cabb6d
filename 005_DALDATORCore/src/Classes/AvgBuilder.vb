' Smooths a stream of samples in one of three ways chosen by AvgMode. AMtimed returns the mean of
' the last closed time window and holds it until the next window closes, raising _AvgBuilt each
' time. AMnormal returns the running mean of the current window. Every other mode passes the
' sample to the filter object built by SetAvgMode. The two window modes keep separate sample lists
' and deadlines, and each window lasts _interval milliseconds.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs


Namespace Classes
<DebuggerNonUserCode()> _
Public Class AvgBuilder
    Implements IAvgBuilder

    ''' <summary>
    ''' Raised only in AMtimed mode, once per closed window, and carries the new held mean.
    ''' </summary>
    Public Event _AvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs) Implements IAvgBuilder._AvgBuilt

    Public Sub OnAvgBuilt(ByVal e As AvgBuiltEventArgs)
        RaiseEvent _AvgBuilt(Me, e)
    End Sub

    ''' <summary>
    ''' Reports whether the length changed. A new length takes effect only when the current window's
    ''' deadline next passes.
    ''' </summary>
    Public Function SetInterval(ByVal value As Integer) As Boolean Implements IAvgBuilder.SetInterval
        Dim ret As Boolean = (_interval <> value)
        _interval = value
        Return ret
    End Function

    ''' <summary>
    ''' The filter is always disposed and rebuilt, even when the mode is unchanged, so any filter
    ''' state is lost.
    ''' </summary>
    Public Function SetAvgMode(ByVal value As AvgMode) As Boolean Implements IAvgBuilder.SetAvgMode
        Dim ret As Boolean = (_avgMode <> value)
        _avgMode = value
        If Not _filterClass Is Nothing Then Call _filterClass.Dispose()
        _filterClass = New DALDATORFilterClass(value)
        Return ret
    End Function

    Public Function GetAvg(ByVal value As Double) As Double Implements INTERFACEs.IAvgBuilder.GetAvg
        If IsDisposed Then Throw New ObjectDisposedException(Me.GetType.Name)
        If _disly__values Is Nothing Then Throw New ObjectDisposedException("_disly__values")
        If _sampl__values Is Nothing Then Throw New ObjectDisposedException("_sampl__values")
        ' Overlapping calls throw. An _AvgBuilt handler runs while this flag is set, so calling
        ' GetAvg from that handler throws. The flag is cleared on every exit, including an
        ' exception from the filter or an _AvgBuilt handler.
        If _isBusy_getAvg Then Throw New ExErrorProgramingException(New Exception("GetAvg must sysnc calculated !"))
        _isBusy_getAvg = True
        Dim ret As Double = 0
        Try
        Select Case AvgMode
            Case AvgMode.AMtimed
                ' A window closes on the first call after its deadline. The default Date deadline
                ' makes the very first call close one at once. The closing call's own value is not
                ' added: with 2, 4 and 6 collected and 8 arriving, the held value becomes 12 / 3 =
                ' 4 and the 8 is dropped.
                If Date.Now > _disly__date Then
                    _disly__date = Now.AddMilliseconds(_interval)
                    _disly__value = 0
                    For i As Integer = 0 To _disly__values.Count - 1
                        _disly__value += _disly__values(i)
                    Next

                    ' With zero or one collected samples, the closing value itself becomes the
                    ' held value.
                    If _disly__values.Count <= 1 Then
                        _disly__value = value
                    Else
                        _disly__value = Double.Parse(_disly__value / _disly__values.Count)
                    End If

                    For i As Integer = 0 To _disly__values.Count - 1
                        _disly__values(i) = 0
                    Next
                    _disly__values.Clear()
                    OnAvgBuilt(New AvgBuiltEventArgs(_disly__value))
                Else
                    _disly__values.Add(value)
                End If
                ' Between closings, the call returns the last held value, not the new sample.
                ret = _disly__value

            Case AvgMode.AMnormal
                ' The window is reset before the sample is added, so the result includes this
                ' sample. For example, 2, 4 and then 6 gives 4, and the first sample after a
                ' deadline stands alone.
                If Date.Now > _sampl__date Then
                    _sampl__date = Now.AddMilliseconds(_interval)
                    For i As Integer = 0 To _sampl__values.Count - 1
                        _sampl__values(i) = 0
                    Next
                    _sampl__values.Clear()
                End If
                _sampl__values.Add(value)
                ret = 0
                For i As Integer = 0 To _sampl__values.Count - 1
                    ret += _sampl__values(i)
                Next
                ret = Double.Parse(ret / _sampl__values.Count)
            Case Else
                ' Any mode other than the two window modes delegates to the filter created for
                ' that mode.
                ret = _filterClass.GetAvg(value)
        End Select
        Finally
        _isBusy_getAvg = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Only the lists are emptied. The deadlines, the held AMtimed value and the filter keep their
    ''' state, so AMtimed returns the old held value until its deadline passes.
    ''' </summary>
    Public Sub Clear() Implements INTERFACEs.IAvgBuilder.Clear
        If Not _sampl__values Is Nothing Then _sampl__values.Clear()
        If Not _disly__values Is Nothing Then _disly__values.Clear()
    End Sub

    Private _interval As Integer
    Private _avgMode As AvgMode
    Private WithEvents _filterClass As IFilter
    Private _disly__values As List(Of Double)
    Private _disly__date As Date
    Private _disly__value As Double
    Private _sampl__values As List(Of Double)
    Private _sampl__date As Date
    Private _isBusy_getAvg As Boolean
    Public Overridable Property Interval() As Integer Implements INTERFACEs.IAvgBuilder.Interval
        Get
            ' Reading the interval in a filter mode throws, although the setter still stores the
            ' value.
            Select Case AvgMode
                Case AvgMode.AMnormal, AvgMode.AMtimed
                    Return _interval
                Case Else
                    Throw New ExParamNotSupportedException("Interval")
            End Select
        End Get
        Set(ByVal value As Integer)
            SetInterval(value)
        End Set
    End Property

    Public Overridable Property AvgMode() As AvgMode Implements INTERFACEs.IAvgBuilder.AvgMode
        Get
            Return _avgMode
        End Get
        Set(ByVal value As AvgMode)
            SetAvgMode(value)
        End Set
    End Property

    Public Sub New(Optional vMode As AvgMode = AvgMode.AMdefault, Optional vInterval As Integer = 210)
        Select Case vMode
            Case AvgMode.AMnormal, AvgMode.AMx, AvgMode.AMsin, AvgMode.AMlog, AvgMode.AMexp, AvgMode.AMt90, AvgMode.AMfast, AvgMode.AMdefault
            Case Else : vMode = vMode : vInterval = vInterval
        End Select
        SetAvgMode(vMode)
        SetInterval(vInterval)
        _disly__values = New List(Of Double)
        _sampl__values = New List(Of Double)

    End Sub
#Region " IDisposableEx "

    Private _isDisposed As Boolean

    <DebuggerHidden()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property

    ''' <summary>
    ''' Only the disposing path releases the filter and the lists, but the flag is set either way.
    ''' GetAvg checks the flag first.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                If Not _filterClass Is Nothing Then _filterClass.Dispose() : _filterClass = Nothing
                Clear()
                _disly__values = Nothing
                _sampl__values = Nothing
            End If
        End If
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
