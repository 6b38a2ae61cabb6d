' Wraps an AvgBuilder in a control so it can sit on a form. Each IAvgBuilder call is forwarded to
' the inner builder, and the builder's _AvgBuilt event is re-raised with the control as sender.
' The inner builder is created in the constructor and released when the control's Disposed event
' fires. After that, calls throw ExNullParamException, while the property getters return their
' default value.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
<DebuggerNonUserCode()> _
Partial Public Class DALDATORAvgBuilderControl
    Implements IAvgBuilder

    Public Event _AvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs) Implements IAvgBuilder._AvgBuilt

    ''' <summary>
    ''' The incoming sender is ignored, so subscribers see the control rather than the inner
    ''' builder.
    ''' </summary>
    Public Sub OnAvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs)
        RaiseEvent _AvgBuilt(Me, e)
    End Sub

    Public Function SetInterval(ByVal value As Integer) As Boolean Implements IAvgBuilder.SetInterval
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.SetInterval(value)
    End Function

    Public Function SetAvgMode(ByVal value As AvgMode) As Boolean Implements IAvgBuilder.SetAvgMode
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.SetAvgMode(value)
    End Function

    Public Function GetAvg(ByVal value As Double) As Double Implements INTERFACEs.IAvgBuilder.GetAvg
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.GetAvg(value)
    End Function

    Public Sub Clear() Implements INTERFACEs.IAvgBuilder.Clear
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        _avgBuilder.Clear()
    End Sub

    Public Overridable Property Interval() As Integer Implements INTERFACEs.IAvgBuilder.Interval
        Get
            ' Return Nothing yields 0 for an Integer, so after disposal the interval reads as 0
            ' instead of throwing.
            If _avgBuilder Is Nothing Then Return Nothing
            Return _avgBuilder.Interval
        End Get
        Set(ByVal value As Integer)
            SetInterval(value)
        End Set
    End Property

    Public Overridable Property AvgMode() As AvgMode Implements INTERFACEs.IAvgBuilder.AvgMode
        Get
            If _avgBuilder Is Nothing Then Return Nothing
            Return _avgBuilder.AvgMode
        End Get
        Set(ByVal value As AvgMode)
            SetAvgMode(value)
        End Set
    End Property

    Private WithEvents _avgBuilder As AvgBuilder

    ''' <summary>
    ''' Mode and interval go straight to the inner builder, defaulting to AMdefault and 210
    ''' milliseconds.
    ''' </summary>
    Public Sub New(Optional ByVal mode As AvgMode = AvgMode.AMdefault, Optional ByVal interval As Integer = 210)
        InitializeComponent()
        _avgBuilder = New AvgBuilder(mode, interval)
        AddHandler _avgBuilder._AvgBuilt, AddressOf OnAvgBuilt
    End Sub


#Region " IDisposableEx "

    <DebuggerHidden()> _
    Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The forwarding handler is detached before the builder is disposed. The field is then nulled
    ''' so that a second Disposed call exits early.
    ''' </summary>
    Private Sub DALDATORAvgBuilderControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If _avgBuilder Is Nothing Then Exit Sub
        RemoveHandler _avgBuilder._AvgBuilt, AddressOf OnAvgBuilt
        _avgBuilder.Dispose()
        _avgBuilder = Nothing
    End Sub

#End Region
End Class
End Namespace
