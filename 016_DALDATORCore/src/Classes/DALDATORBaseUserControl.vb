' Windows Forms user control base that keeps almost no state of its own. The constructor creates a
' DALDATORBaseUI helper and stores it through SetBaseUI, and nearly every property and method
' forwards to that helper. The error-message-box switches, the splash call and error reporting go
' to the helper's BaseClass instead. Setup runs in a fixed order: New installs the helper before
' InitializeComponent, then a derived control calls NewDaldatorControl, which hands the control
' and the derived class to the helper. Visibility, enabled, handle and dispose changes make the
' helper re-evaluate its GUI update timer.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Windows Forms user control whose members forward to a DALDATORBaseUI created in the constructor.
''' A derived control attaches its own class by calling NewDaldatorControl after its
''' InitializeComponent.
''' </summary>
<DebuggerDisplay("{ToString}")> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
<DefaultEvent("_EError")> _
Public Class DALDATORBaseUserControl
    Implements IBaseUI
    Implements IBaseUserControl
    Implements IBaseSettingsEvent
    Implements IErrorEvents
    Implements IBaseUIEvent
    Implements IBaseUIFunction


#Region "Events"
    Public Event _EError(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ErrorEventArgs) Implements DALDATOR.Core.INTERFACEs.IErrorEvents._EError
    ''' <summary>
    ''' When Basics.Invokable(Me) is true, the call is re-dispatched through Control.Invoke, which
    ''' runs this same method on the thread that owns the control's handle. The event is raised only
    ''' on the branch where Invokable is false, so handlers of _EError run on that thread.
    ''' </summary>
    Protected Overridable Sub OnError(ByVal e As DALDATOR.Core.EventArgs.ErrorEventArgs) Implements IErrorEvents.OnError
        If Basics.Invokable(Me) Then
            Invoke(New IErrorEvents.OnErrorDelegate(AddressOf OnError), New Object() {e})
        Else
            RaiseEvent _EError(Me, e)
        End If
    End Sub

    Public Event _ESettingsLoaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsLoaded
    ''' <summary>
    ''' The settings events are raised directly on the caller's thread, with no Invokable check,
    ''' unlike OnError.
    ''' </summary>
    Protected Overridable Sub OnSettingsLoaded(ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
        RaiseEvent _ESettingsLoaded(Me, e)
    End Sub
    Public Event _ESettingsSaving(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsSaving
    Protected Overridable Sub OnSettingsSaving(ByVal e As DALDATOR.Core.EventArgs.SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsSaving
        RaiseEvent _ESettingsSaving(Me, e)
    End Sub

    Public Event _EElementEventBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.EventBeginEventArgs) Implements IBaseUIEvent._EElementEventBegin
    ''' <summary>
    ''' The element events pass the incoming sender through, not Me, so handlers see the element
    ''' that fired rather than this control.
    ''' </summary>
    Protected Overridable Sub OnElementEventBegin(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.EventBeginEventArgs) Implements IBaseUIEvent.OnElementEventBegin
        RaiseEvent _EElementEventBegin(sender, e)
    End Sub
    Public Event _EElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements IBaseUIEvent._EElementEventEnd
    Protected Overridable Sub OnElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements IBaseUIEvent.OnElementEventEnd
        RaiseEvent _EElementEventEnd(sender, e)
    End Sub
    Public Event _EElementEvent(ByVal sender As Object, ByVal e As Object) Implements IBaseUIEvent._EElementEvent
    Protected Overridable Sub OnElementEvent(ByVal sender As Object, ByVal e As Object) Implements IBaseUIEvent.OnElementEvent
        RaiseEvent _EElementEvent(sender, e)
    End Sub

    Public Event _EGuiUpdating(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.GuiUpdatingEventArgs) Implements IBaseUIEvent._EGuiUpdating
    Protected Overridable Sub OnGuiUpdating(ByVal e As DALDATOR.Core.EventArgs.GuiUpdatingEventArgs) Implements IBaseUIEvent.OnGuiUpdating
        RaiseEvent _EGuiUpdating(Me, e)
    End Sub

#End Region

#Region " Class "
    ''' <summary>
    ''' Empty body for IBaseClassEx.SetBaseClass; the BaseClass read through this control always
    ''' comes from BaseUI.
    ''' </summary>
    Private Sub SetBaseClass(ByVal value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
        ' Do nothing
    End Sub
    Private Sub SetBaseClassEx(ByVal value As IBaseClassEx) Implements IBaseClassEx.SetBaseClassEx, DALDATOR.Core.INTERFACEs.IBaseUI.SetBaseClassEx
        ' Forwarded to the helper, which holds the derived class; this control keeps no copy.
        BaseUI.SetBaseClassEx(value)
    End Sub
    ''' <summary>
    ''' Only writer of _vBaseUI. CType throws for any IBaseUI that is not a DALDATORBaseUI, and
    ''' other members cast BaseUI back to that type.
    ''' </summary>
    Private Sub SetBaseUI(ByVal value As DALDATOR.Core.INTERFACEs.IBaseUI) Implements DALDATOR.Core.INTERFACEs.IBaseUI.SetBaseUI
        _vBaseUI = CType(value, DALDATORBaseUI)
    End Sub
    Private Sub SetBaseUserControl(ByVal value As IBaseUserControl) Implements IBaseUserControl.SetBaseUserControl
        ' Do nothing
    End Sub
    Public Overridable Sub NewDaldatorControl(ByVal vDerivedClass As DALDATOR.Core.INTERFACEs.IBaseClassEx, ByVal vSetDerivedClassDelegate As IDerivedClass.SetDerivedClassDelegate) Implements IBaseUserControl.NewDaldatorControl
        ' BaseUI is declared as IBaseUI, so it is cast back to DALDATORBaseUI to reach
        ' NewDaldatorUI. Me is passed along with the derived class, so the helper receives both
        ' the control and the object implementing the derived logic.
        CType(BaseUI, DALDATORBaseUI).NewDaldatorUI(Me, vDerivedClass, vSetDerivedClassDelegate)
    End Sub
    Protected Overrides Sub OnHandleDestroyed(e As System.EventArgs)
        ' Two separate Try blocks let a failure in the splash call still reach
        ' MyBase.OnHandleDestroyed. Exceptions from either step go to BaseClass.SetError and are
        ' not rethrown.
        Try
            BaseClass.ShowSplashScreen(Me, "OnHandleDestroying")
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
        Try
            MyBase.OnHandleDestroyed(e)
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub
#End Region

#Region " Type "
    Public Sub SetBaseType(ByVal value As Type) Implements IBaseUI.SetBaseType
        BaseUI.SetBaseType(value)
    End Sub
#End Region

#Region " Binding "
    ' Binding UI to the Data
    Public Overridable Sub UpgradeBindingEvents() Implements IBaseUIFunction.UpgradeBindingEvents
        Me.BaseUI.UpgradeBindingEvents()
    End Sub
    Public Overridable Sub BindElements(ByVal vArray As IEnumerable(Of Object)) Implements IBaseUIFunction.BindElements
        ' BaseUI is declared as IBaseUI, so these overloads reach the helper's IBaseUIFunction
        ' implementation through a cast rather than a direct call.
        CType(Me.BaseUI, IBaseUIFunction).BindElements(vArray)
    End Sub
    Public Overridable Sub BindElements() Implements IBaseUIFunction.BindElements
        CType(Me.BaseUI, IBaseUIFunction).BindElements()
    End Sub
    Public Overridable Sub ReleaseElements() Implements IBaseUIFunction.ReleaseElements
        Me.BaseUI.ReleaseElements()
    End Sub
    Public Overridable Sub SetElementsEventsEnabled(ByVal value As Boolean) Implements IBaseUIFunction.SetElementsEventsEnabled
        BaseUI.SetElementsEventsEnabled(value)
    End Sub
    Public Sub DisableElementsEvents() Implements IBaseUIFunction.DisableElementsEvents
        BaseUI.DisableElementsEvents()
    End Sub
    Public Sub EnableElementsEvents() Implements IBaseUIFunction.EnableElementsEvents
        BaseUI.EnableElementsEvents()
    End Sub
    Public Sub PerformEvent(ByVal vElement As Object, ByVal e As Object) Implements IBaseUIFunction.PerformEvent
        BaseUI.PerformEvent(vElement, e)
    End Sub

#End Region

#Region " GuiUpdate "
    Public Overridable Sub UpdateGui() Implements IBaseUIFunction.UpdateGui
        ' Each UpdateGui and BeginUpdateGui overload makes the same IBaseUIFunction cast and
        ' passes vCauser and e through unchanged.
        CType(BaseUI, IBaseUIFunction).UpdateGui()
    End Sub
    Public Overridable Sub UpdateGui(ByVal vCauser As Object, ByVal e As Object) Implements IBaseUIFunction.UpdateGui
        CType(BaseUI, IBaseUIFunction).UpdateGui(vCauser, e)
    End Sub
    Public Overridable Sub UpdateGui(ByVal vCauser As Object) Implements IBaseUIFunction.UpdateGui
        CType(BaseUI, IBaseUIFunction).UpdateGui(vCauser)
    End Sub
    Public Overridable Sub BeginUpdateGui() Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui()
    End Sub
    Public Overridable Sub BeginUpdateGui(ByVal vCauser As Object, ByVal e As Object) Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser, e)
    End Sub
    Public Overridable Sub BeginUpdateGui(ByVal vCauser As Object) Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser)
    End Sub
    Public Overridable Sub SetGuiEnabled(ByVal value As Boolean) Implements IBaseUIFunction.SetGuiEnabled
        Me.BaseUI.SetGuiEnabled(value)
    End Sub
    Public Overridable Sub IgnoreNextGuiUpdate() Implements IBaseUIFunction.IgnoreNextGuiUpdate
        Me.BaseUI.IgnoreNextGuiUpdate()
    End Sub
    ''' <summary>
    ''' Friend, so only this assembly can switch GUI updates directly; other code uses
    ''' DisableGuiUpdate and EnableGuiUpdate.
    ''' </summary>
    Friend Overridable Sub SetGuiUpdateEnabled(ByVal value As Boolean) Implements IBaseUIFunction.SetGuiUpdateEnabled
        Me.BaseUI.SetGuiUpdateEnabled(value)
    End Sub
    Public Sub DisableGuiUpdate() Implements IBaseUIFunction.DisableGuiUpdate
        Me.BaseUI.DisableGuiUpdate()
    End Sub
    Public Sub EnableGuiUpdate() Implements IBaseUIFunction.EnableGuiUpdate
        Me.BaseUI.EnableGuiUpdate()
    End Sub
#End Region

#Region " ErrorMessage "

    Public Sub SetErrorMessageBoxEnabled(ByVal value As Boolean) Implements IBaseUIFunction.SetErrorMessageBoxEnabled
        ' The error-message-box switches act on BaseClass, not BaseUI, so they change the setting
        ' held by the helper's base class.
        BaseClass.SetErrorMessageBoxEnabled(value)
    End Sub
    Public Sub EnableErrorMessageBox() Implements IBaseUIFunction.EnableErrorMessageBox
        BaseClass.EnableErrorMessageBox()
    End Sub
    Public Sub DisableErrorMessageBox() Implements IBaseUIFunction.DisableErrorMessageBox
        BaseClass.DisableErrorMessageBox()
    End Sub

#End Region

#Region " GuiEnable & WaitCursor "
    Public Sub ShowWaitCursor(ByVal value As System.Windows.Forms.Cursor) Implements IBaseUIFunction.ShowWaitCursor
        BaseUI.ShowWaitCursor(value)
    End Sub
    Public Sub ShowAppStarting(ByVal value As Boolean) Implements IBaseUIFunction.ShowAppStarting
        BaseUI.ShowAppStarting(value)
    End Sub

#End Region

#Region " GuiUpdateTimer "
    Public ReadOnly Property GuiUpdateEnabed As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiUpdateEnabed
        Get
            Return BaseUI.GuiUpdateEnabed
        End Get
    End Property
    Public Overridable Sub CheckIfCritical() Implements IBaseUIFunction.CheckIfCritical
        BaseUI.CheckIfCritical()
    End Sub
    Public Overridable Function IsCritical() As Boolean Implements IBaseUIFunction.IsCritical
        Return BaseUI.IsCritical()
    End Function
    ''' <summary>
    ''' Every timer setter calls CheckIfCritical before forwarding, so the helper's critical state
    ''' is refreshed before the enabled state or the interval changes.
    ''' </summary>
    Public Overridable Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100) Implements IBaseUIFunction.SetGuiUpdateTimerEnabled
        CheckIfCritical()
        CType(BaseUI, IBaseUIFunction).SetGuiUpdateTimerEnabled(vEnabled, vInterval)
    End Sub
    Public Overridable Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100) Implements IBaseUIFunction.EnableGuiUpdateTimer
        CheckIfCritical()
        CType(BaseUI, IBaseUIFunction).EnableGuiUpdateTimer(vInterval)
    End Sub
    Public Overridable Sub DisableGuiUpdateTimer() Implements IBaseUIFunction.DisableGuiUpdateTimer
        CheckIfCritical()
        BaseUI.DisableGuiUpdateTimer()
    End Sub
    Public Overridable ReadOnly Property GuiUpdateTimerEnabled() As Boolean Implements IBaseUIFunction.GuiUpdateTimerEnabled
        Get
            ' Reports False whenever IsCritical is true, whatever the helper's own flag says. For
            ' example, if the helper's timer flag is True but IsCritical returns True, callers
            ' read False.
            If IsCritical() Then
                Return False
            Else
                Return BaseUI.GuiUpdateTimerEnabled
            End If
        End Get
    End Property

    Public Event _EGuiUpdateTimerEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IBaseUIFunction._EGuiUpdateTimerEnabledChanged
    ''' <summary>
    ''' Same marshalling pattern as OnError. It is Protected but not Overridable, so derived
    ''' controls can call it but cannot replace it.
    ''' </summary>
    Protected Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs) Implements IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
        If Basics.Invokable(Me) Then
            Invoke(New IBaseUIFunction.OnGuiUpdateTimerEnabledChangedDelegate(AddressOf OnGuiUpdateTimerEnabledChanged), New Object() {e})
        Else
            RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
        End If
    End Sub

    Private Sub DALDATORBaseUserControl_CriticalEventChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Disposed, Me.VisibleChanged, Me.HandleDestroyed, Me.HandleCreated, Me.EnabledChanged
        ' Each of these control events may change whether the timer is allowed to run, so the
        ' helper recomputes it. The handler runs for Disposed as well, which means the helper is
        ' still dereferenced during disposal.
        CType(BaseUI, DALDATORBaseUI).EvaluateGuiUpdateTimerEnabled()
    End Sub


#End Region
#Region "Properties"

    Public Overridable ReadOnly Property BaseClass() As DALDATORBaseClass Implements IBaseClassEx.BaseClass, DALDATOR.Core.INTERFACEs.IBaseUI.BaseClass
        Get
            Return BaseUI.BaseClass
        End Get
    End Property
    Protected Overridable ReadOnly Property BaseClassEx() As IBaseClassEx Implements IBaseClassEx.BaseClassEx, DALDATOR.Core.INTERFACEs.IBaseUI.BaseClassEx
        Get
            Return BaseUI.BaseClassEx
        End Get
    End Property
    Public Overridable ReadOnly Property IsError() As Boolean Implements IBaseClassHelpers.IsError, DALDATOR.Core.INTERFACEs.IBaseUI.IsError
        Get
            Return BaseUI.IsError
        End Get
    End Property
    Public ReadOnly Property IsDisposed() As Boolean Implements IBaseUserControl.IsDisposed, DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed, DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposed
        Get
            Return BaseUI.IsDisposed
        End Get
    End Property
    Protected Overridable ReadOnly Property IsDisposing() As Boolean Implements IBaseClassEx.IsDisposing, DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposing
        Get
            Return BaseUI.IsDisposing
        End Get
    End Property
    Friend Overridable ReadOnly Property IsClosing() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsClosing
        Get
            Return BaseUI.IsClosing
        End Get
    End Property
    <Browsable(True)> _
    Public Overridable ReadOnly Property BaseType() As Type Implements IBaseUI.BaseType
        Get
            Return BaseUI.BaseType
        End Get
    End Property
    <Browsable(True)> _
    Public Overridable ReadOnly Property IsInstance() As Boolean Implements IBaseUI.IsInstance
        Get
            Return BaseUI.IsInstance
        End Get
    End Property
    <Browsable(True)> _
    Public Overridable ReadOnly Property IsInherited() As Boolean Implements IBaseUI.IsInherited
        Get
            Return BaseUI.IsInherited
        End Get
    End Property
    ''' <summary>
    ''' Assigned only through SetBaseUI in New. Nearly every member dereferences it, so it must be
    ''' set before any of them run.
    ''' </summary>
    Private WithEvents _vBaseUI As DALDATORBaseUI
    Public ReadOnly Property BaseUI() As IBaseUI
        Get
            Return Me._vBaseUI
        End Get
    End Property
    Public Overridable ReadOnly Property BaseUserControl() As IBaseUserControl Implements IBaseUserControl.BaseUserControl
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property ElementsEventsEnabled() As Boolean Implements IBaseUIProperty.ElementsEventsEnabled
        Get
            Return BaseUI.ElementsEventsEnabled
        End Get
    End Property
    Public ReadOnly Property GuiEnabled() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiEnabled
        Get
            Return BaseUI.GuiEnabled
        End Get
    End Property

    ''' <summary>
    ''' Overloads hides Control.Name by name and signature. Code that holds this type reads and
    ''' writes BaseUI.Name, while code that holds a plain Control reference still gets Control.Name.
    ''' </summary>
    Public Overloads Property Name() As String Implements IBaseUIProperty.Name
        Get
            Return BaseUI.Name
        End Get
        Set(ByVal value As String)
            BaseUI.Name = value
        End Set
    End Property


#End Region

    Public Sub New()
        MyBase.New()
        ' The helper is installed before InitializeComponent, so any of this class's members that
        ' the designer code touches, such as Name, find a helper instead of Nothing.
        SetBaseUI(New DALDATORBaseUI(Me))
        InitializeComponent()
    End Sub

    Public Overrides Function ToString() As String
        ' Also used by the DebuggerDisplay attribute on the class, so the debugger shows the
        ' helper's text.
        Return BaseUI.ToString
    End Function

    ''' <summary>
    ''' Widening, so a control can be passed wherever a DALDATORBaseClass is expected; the result is
    ''' the helper's BaseClass.
    ''' </summary>
    Shared Widening Operator CType(ByVal vDALDATORBaseUserControl As DALDATORBaseUserControl) As DALDATORBaseClass
        Return vDALDATORBaseUserControl.BaseClass
    End Operator

    ''' <summary>
    ''' Nothing on either side gives False, so ctrl &lt;&gt; Nothing gives True. Otherwise the
    ''' comparison is left to DALDATORBaseClass = Type.
    ''' </summary>
    Shared Operator =(ByVal vDALDATORBaseUserControl As DALDATORBaseUserControl, ByVal vType As Type) As Boolean
        If vDALDATORBaseUserControl Is Nothing OrElse vType Is Nothing Then Return False
        Return vDALDATORBaseUserControl.BaseClass = vType
    End Operator
    Shared Operator <>(ByVal vDALDATORBaseUserControl As DALDATORBaseUserControl, ByVal vType As Type) As Boolean
        ' Visual Basic requires = and <> to be overloaded in pairs; each <> is simply the negation
        ' of the matching =.
        Return Not vDALDATORBaseUserControl = vType
    End Operator

    ''' <summary>
    ''' Same Nothing rule as the Type overload; the comparison is left to DALDATORBaseClass =
    ''' Control.
    ''' </summary>
    Shared Operator =(ByVal vDALDATORBaseUserControl As DALDATORBaseUserControl, ByVal vControl As Control) As Boolean
        If vDALDATORBaseUserControl Is Nothing OrElse vControl Is Nothing Then Return False
        Return vDALDATORBaseUserControl.BaseClass = vControl
    End Operator
    Shared Operator <>(ByVal vDALDATORBaseUserControl As DALDATORBaseUserControl, ByVal vControl As Control) As Boolean
        Return Not vDALDATORBaseUserControl = vControl
    End Operator


End Class
End Namespace
