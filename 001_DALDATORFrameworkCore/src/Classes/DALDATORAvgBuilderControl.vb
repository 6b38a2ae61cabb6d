' Exposes one AvgBuilder through IAvgBuilder as a component, forwarding each member to the inner
' builder created in the constructor. The inner builder's _AvgBuilt is re-raised with this control
' as sender, so subscribers see the control instead of the builder. When the control's Disposed
' event fires, the handler is detached and the inner builder is disposed and released. From then
' on the methods throw ExNullParamException, while the property getters return default values.
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Helper.Constants


Namespace Classes
''' <summary>
''' Holds no averaging state of its own. Everything lives in _avgBuilder, which is Nothing after
''' disposal.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
Public Class DALDATORAvgBuilderControl
    Implements IAvgBuilder
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Variables"
    Private WithEvents _avgBuilder As Classes.AvgBuilder
    Public Event _AvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs) Implements IAvgBuilder._AvgBuilt
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------

    Public Sub OnAvgBuilt(ByVal sender As Object, ByVal e As AvgBuiltEventArgs)
        ' Swaps the inner builder for this control as sender and passes the event arguments on
        ' unchanged.
        RaiseEvent _AvgBuilt(Me, e)
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Constructor, Dispose"
    Public Sub New(Optional ByVal mode As AvgMode = AvgMode.LastSecond, Optional ByVal interval As Integer = 210)
        InitializeComponent()

        ' Same defaults as AvgBuilder: LastSecond mode and a 210 ms interval.
        _avgBuilder = New AvgBuilder(mode, interval)
        ' Wired by AddHandler rather than Handles, so only the matching RemoveHandler in the
        ' Disposed handler detaches it.
        AddHandler _avgBuilder._AvgBuilt, AddressOf OnAvgBuilt

    End Sub

    Public ReadOnly Property IsDisposed() As Boolean Implements IAvgBuilder.IsDisposed
        Get
            ' Reports the control's own disposal state. The inner builder's IsDisposed is not
            ' consulted.
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The null check makes a repeated Disposed notification do nothing, because the builder is
    ''' released on the first one.
    ''' </summary>
    Private Sub DALDATORAvgBuilderControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If _avgBuilder IsNot Nothing Then
            RemoveHandler _avgBuilder._AvgBuilt, AddressOf OnAvgBuilt
            _avgBuilder.Dispose()
            _avgBuilder = Nothing
        End If
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Interface Functions"
    Public Function SetInterval(ByVal value As Integer) As Boolean Implements IAvgBuilder.SetInterval
        ' After disposal, calls throw here instead of reaching a released builder. The other
        ' interface methods follow the same rule.
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.SetInterval(value)
    End Function

    Public Function SetAvgMode(ByVal value As AvgMode) As Boolean Implements IAvgBuilder.SetAvgMode
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.SetAvgMode(value)
    End Function

    Public Function GetAvg(ByVal value As Double) As Double Implements IAvgBuilder.GetAvg
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        Return _avgBuilder.GetAvg(value)
    End Function

    Public Sub Clear() Implements IAvgBuilder.Clear
        If _avgBuilder Is Nothing Then Throw New ExNullParamException("_avgBuilder")
        _avgBuilder.Clear()
    End Sub
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
    'Region "###########################################################################    Properties"
    Public Overridable Property Interval() As Integer Implements IAvgBuilder.Interval
        Get
            ' After disposal this returns 0 instead of throwing. Before disposal, the inner getter
            ' throws for modes other than SampleIntervall and DisplayIntervall.
            If _avgBuilder Is Nothing Then Return 0
            Return _avgBuilder.Interval
        End Get
        Set(ByVal value As Integer)
            SetInterval(value)
        End Set
    End Property
    Public Overridable Property AvgMode() As AvgMode Implements IAvgBuilder.AvgMode
        Get
            ' Nothing converts to the enum's zero value, so after disposal the mode reads as that
            ' value.
            If _avgBuilder Is Nothing Then Return Nothing
            Return _avgBuilder.AvgMode
        End Get
        Set(ByVal value As AvgMode)
            ' Routed through SetAvgMode, so setting the mode after disposal throws
            ' ExNullParamException.
            SetAvgMode(value)
        End Set
    End Property
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    'End Region
End Class
End Namespace
