' Turns a stream of samples into a smoothed value, one sample per GetAvg call. The constructor,
' the Interval and AvgMode setters all go through SetInterval and SetAvgMode, so every mode
' assignment replaces the filter object and drops its history. The two window modes keep their own
' list and window-end stamp, taken from DateTime.Now plus the interval in milliseconds. The filter
' object is consulted only for the remaining modes. _isBusy_getAvg guards GetAvg against re-entry,
' and that includes _AvgBuilt handlers, which run while the flag is still set.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper.Constants
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace Classes
''' <summary>
''' SampleIntervall returns the mean of the samples in the current window. DisplayIntervall holds
''' one value per window and raises _AvgBuilt at each window end. Any other mode goes to a
''' DALDATORFilterClass built for that mode.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
Public Class AvgBuilder
    Implements IAvgBuilder
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Variables"
    Private WithEvents _filterClass As Core.INTERFACEs.IFilter
    Private _isDisposed As Boolean
    Private _isBusy_getAvg As Boolean
    ''' <summary>
    ''' Samples of the current SampleIntervall window. The list is emptied at each window end and
    ''' set to Nothing by Dispose.
    ''' </summary>
    Private _sampl__values As List(Of Double)
    ''' <summary>
    ''' End of the current SampleIntervall window. It starts at DateTime's default value, so the
    ''' first GetAvg call in this mode always opens a new window.
    ''' </summary>
    Private _sampl__date As DateTime
    Private _disly__values As List(Of Double)
    Private _disly__date As DateTime
    ''' <summary>
    ''' Last published DisplayIntervall value. GetAvg returns it between window ends, and Clear
    ''' leaves it untouched.
    ''' </summary>
    Private _disly__value As Double
    ''' <summary>
    ''' Window length in milliseconds, read only by the two window modes.
    ''' </summary>
    Private _interval As Integer
    Private _avgMode As Enums.AvgMode
    Public Event _AvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs) Implements IAvgBuilder._AvgBuilt
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Public Sub New(Optional ByVal vMode As AvgMode = AvgMode.LastSecond, _
                   Optional ByVal vInterval As Integer = 210)
        ' The mode is set first because SetAvgMode also builds the filter object. The lists are
        ' created afterwards, so nothing called here may touch them.
        SetAvgMode(vMode)
        SetInterval(vInterval)
        _disly__values = New List(Of Double)
        _sampl__values = New List(Of Double)

    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Dispose()"
    Public ReadOnly Property IsDisposed() As Boolean Implements IAvgBuilder.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                If _filterClass IsNot Nothing Then _filterClass.Dispose() : _filterClass = Nothing
                ' Clear runs before the lists are dropped. After that, the guards in GetAvg throw
                ' ObjectDisposedException.
                Me.Clear()

                _disly__values = Nothing
                _sampl__values = Nothing
            End If
        End If
        ' The builder is marked disposed even when disposing is False, and in that case the filter
        ' and lists are left as they are.
        _isDisposed = True
    End Sub
    Public Overloads Sub Dispose() Implements IAvgBuilder.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    SetInterval()"
    Public Function SetInterval(ByVal value As Integer) As Boolean Implements IAvgBuilder.SetInterval
        ' Returns True only when the value changes. No range check is applied, and the value feeds
        ' AddMilliseconds in both window modes.
        SetInterval = _interval <> value
        _interval = value
    End Function
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    SetAvgMode()"
    Public Function SetAvgMode(ByVal value As AvgMode) As Boolean Implements IAvgBuilder.SetAvgMode
        SetAvgMode = _avgMode <> value
        _avgMode = value
        ' A new filter is built on every call, even for an unchanged mode. The return value only
        ' reports whether the mode differed.
        If _filterClass IsNot Nothing Then _filterClass.Dispose()
        _filterClass = New DALDATORFilterClass(value)
    End Function
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    GetAvg()"
    Public Function GetAvg(ByVal value As Double) As Double Implements IAvgBuilder.GetAvg
        If Me.IsDisposed Then Throw New ObjectDisposedException(Me.GetType.Name)
        If _disly__values Is Nothing Then Throw New ObjectDisposedException("_disly__values")
        If _sampl__values Is Nothing Then Throw New ObjectDisposedException("_sampl__values")
        ' GetAvg is not reentrant. The flag is cleared on every exit, including an exception
        ' from the filter or an _AvgBuilt handler.
        If _isBusy_getAvg Then Throw New ExErrorProgramingException(New Exception("GetAvg must sysnc calculated !"))
        _isBusy_getAvg = True
        GetAvg = 0
        Try

        ' The mode is read through the Overridable property, so a subclass overriding AvgMode
        ' decides which branch runs.
        Select Case AvgMode
            Case Enums.AvgMode.SampleIntervall
                ' A window ends once the clock passes its end stamp, and the sample of that call
                ' starts the new window. Example with interval 210: samples 2 and 4 inside one
                ' window return 2, then 3. The first sample after the end, say 10, returns 10.
                If DateTime.Now > _sampl__date Then
                    _sampl__date = Now.AddMilliseconds(_interval)
                    For i As Integer = 0 To _sampl__values.Count - 1
                        _sampl__values.Item(i) = 0
                    Next
                    _sampl__values.Clear()
                End If
                _sampl__values.Add(value)
                GetAvg = 0
                For i As Integer = 0 To _sampl__values.Count - 1
                    GetAvg += _sampl__values.Item(i)
                Next
                ' Mean of the window including the current sample. The count is at least 1 here
                ' because a value was just added.
                GetAvg = Double.Parse(GetAvg / _sampl__values.Count)


            Case Enums.AvgMode.DisplayIntervall
                ' At a window end the collected values are averaged and published, and the sample
                ' of that call is not stored. Example: 2, 4 and 6 are collected, then 8 arrives
                ' after the end. The mean 4 is published, returned and sent with _AvgBuilt, and
                ' the list restarts empty.
                If DateTime.Now > _disly__date Then
                    _disly__date = Now.AddMilliseconds(_interval)

                    _disly__value = 0
                    For i As Integer = 0 To _disly__values.Count - 1
                        _disly__value += _disly__values.Item(i)
                    Next
                    ' With zero or one collected value the current sample is published instead.
                    ' This is also what happens on the first call, because the end stamp starts at
                    ' DateTime's default.
                    If _disly__values.Count <= 1 Then
                        _disly__value = value
                    Else
                        _disly__value = Double.Parse(_disly__value / _disly__values.Count)
                    End If


                    For i As Integer = 0 To _disly__values.Count - 1
                        _disly__values.Item(i) = 0
                    Next
                    _disly__values.Clear()
                    ' Raised while _isBusy_getAvg is still set, so a handler that calls GetAvg on
                    ' this builder gets ExErrorProgramingException.
                    OnAvgBuilt(New AvgBuiltEventArgs(_disly__value))
                Else
                    ' Between window ends the sample is only collected, and the last published
                    ' value is returned.
                    _disly__values.Add(value)
                End If
                GetAvg = _disly__value


            Case Else
                ' These modes keep their history inside _filterClass, which SetAvgMode replaces.
                GetAvg = _filterClass.GetAvg(value)

        End Select
        Finally
        _isBusy_getAvg = False
        End Try
        Return GetAvg
    End Function
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Clear()"
    Public Sub Clear() Implements IAvgBuilder.Clear
        ' Empties both windows but keeps their end stamps, the published display value and the
        ' filter's history.
        If _sampl__values IsNot Nothing Then _sampl__values.Clear()
        If _disly__values IsNot Nothing Then _disly__values.Clear()
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Properties"
    Public Overridable Property Interval() As Integer Implements IAvgBuilder.Interval
        Get
            ' Reading Interval is supported only in the two window modes. Writing is accepted in
            ' any mode and just stores the value.
            Select Case AvgMode
                Case Enums.AvgMode.SampleIntervall, Enums.AvgMode.DisplayIntervall
                    Return _interval
                Case Else
                    Throw New ExParamNotSupportedException("Interval")
            End Select
        End Get
        Set(ByVal value As Integer)
            SetInterval(value)
        End Set
    End Property
    Public Overridable Property AvgMode() As Enums.AvgMode Implements IAvgBuilder.AvgMode
        Get
            Return _avgMode
        End Get
        Set(ByVal value As Enums.AvgMode)
            SetAvgMode(value)
        End Set
    End Property
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Events"
    Public Sub OnAvgBuilt(ByVal e As AvgBuiltEventArgs)
        ' Raised synchronously on the thread that called GetAvg.
        RaiseEvent _AvgBuilt(Me, e)
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
End Class
End Namespace
