' A Windows Forms base form that hands almost all of its behavior to a DALDATORBaseUI created for
' it in the constructor. Nearly every member calls the same member on BaseUI, sometimes through an
' IBaseUIFunction cast. The error-message-box switches go to BaseClass, which BaseUI also
' supplies. The form itself adds lifecycle handling: visibility, enablement, handle and dispose
' changes make BaseUI re-evaluate its GUI update timer, and the closing overrides show and close a
' splash screen while passing exceptions to BaseClass.SetError instead of rethrowing them. Error
' and timer-change events are marshalled with Invoke, while settings and element events are raised
' on the calling thread.
Imports DALDATOR.Framework.Core.EventArgs
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs
Imports System.ComponentModel

Namespace Classes
<DebuggerDisplay("{" & NameOf(ToString) & "}")>
<DefaultEvent("_EError")>
<ToolboxBitmapAttribute("C:\DALDATOR\FrameWork\Core\Control\Resources\SYBERIO16x16.png")>
<TypeConverter(GetType(ExpandableObjectConverter))>
Partial Public Class DALDATORBaseForm
    Implements IBaseForm

#Region "Variables"
    ''' <summary>
    ''' Assigned only through SetBaseUI, which casts to DALDATORBaseUI. Every delegating member
    ''' reads it via the BaseUI property, so any member reached before the constructor assigns it
    ''' would dereference Nothing.
    ''' </summary>
    Private WithEvents _vBaseUI As DALDATORBaseUI

#End Region

#Region "Constructor & Destructor"
    Public Sub New()
        MyBase.New()
        ' Created first because later steps, including InitializeComponent, can reach BaseUI. The
        ' shadowed Name setter and the handler for HandleCreated, VisibleChanged and
        ' EnabledChanged both dereference it.
        SetBaseUI(New DALDATORBaseUI(Me))
        Text = _
            Helper.Strings.BelriLorTechnologiesGmbHStringBuilder("BaseForm")
        InitializeComponent()
        ' Runs last, after InitializeComponent. Because it is Overridable, a derived override runs
        ' here before the derived class's own constructor body, so that class's field initializers
        ' and constructor code have not run yet.
        NewDaldatorForm()
    End Sub
#End Region

#Region "Properties IBaseUIFunction"
#Region "Methods - IBaseUIFunction"
    ''' <summary>
    ''' The timer setters run CheckIfCritical first and then forward through the IBaseUIFunction
    ''' view of BaseUI. When a caller passes no interval through this class, 100 is sent.
    ''' </summary>
    Public Overridable Sub SetGuiUpdateTimerEnabled(vEnabled As Boolean, Optional vInterval As Integer = 100) Implements IBaseUIFunction.SetGuiUpdateTimerEnabled
        CheckIfCritical()
        CType(BaseUI, IBaseUIFunction).SetGuiUpdateTimerEnabled(vEnabled, vInterval)
    End Sub

    Public Overridable Sub EnableGuiUpdateTimer(Optional vInterval As Integer = 100) Implements IBaseUIFunction.EnableGuiUpdateTimer
        CheckIfCritical()
        CType(BaseUI, IBaseUIFunction).EnableGuiUpdateTimer(vInterval)
    End Sub

    Public Overridable Sub DisableGuiUpdateTimer() Implements IBaseUIFunction.DisableGuiUpdateTimer
        CheckIfCritical()
        BaseUI.DisableGuiUpdateTimer()
    End Sub
#End Region
#Region "Properties - IBaseUIFunction"
    Public Overridable ReadOnly Property GuiUpdateTimerEnabled() As Boolean Implements IBaseUIFunction.GuiUpdateTimerEnabled
        Get
            ' Unlike the setters, the getter does not call CheckIfCritical. While IsCritical is
            ' true it reports False without asking BaseUI.
            If IsCritical() Then Return False
            Return BaseUI.GuiUpdateTimerEnabled
        End Get
    End Property
#End Region
#Region "Event - IBaseUIFunction"
    Public Event _EGuiUpdateTimerEnabledChanged(sender As Object, e As System.EventArgs) Implements IBaseUIFunction._EGuiUpdateTimerEnabledChanged

    Protected Sub OnGuiUpdateTimerEnabledChanged(e As System.EventArgs) Implements IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
        ' When Basics.Invokable reports True, the method calls itself again through Control.Invoke
        ' with the same argument. The event is raised only on the branch where Invokable is False,
        ' so handlers are expected to run on the form's thread.
        If Basics.Invokable(Me) Then Invoke(New IBaseUIFunction.OnGuiUpdateTimerEnabledChangedDelegate(AddressOf OnGuiUpdateTimerEnabledChanged), e) Else RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Each of these lifecycle events can change whether timer-driven GUI updates may run, so
    ''' BaseUI recomputes the timer state on every one. The cast needs BaseUI to be a
    ''' DALDATORBaseUI, which SetBaseUI enforces. Because HandleDestroyed is in the list, this
    ''' handler also runs inside OnHandleDestroyed below.
    ''' </summary>
    Private Sub DALDATORBaseUserControl_CriticalEventChanged(sender As Object, e As System.EventArgs) Handles MyBase.Disposed, MyBase.VisibleChanged, MyBase.HandleDestroyed, MyBase.HandleCreated, MyBase.EnabledChanged
        CType(BaseUI, DALDATORBaseUI).EvaluateGuiUpdateTimerEnabled()
    End Sub

#End Region
#End Region

#Region "Functions"
    ''' <summary>
    ''' DebuggerDisplay on the class calls this, so the debugger shows BaseUI's text for the form.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return BaseUI.ToString
    End Function
#End Region

#Region "Å_Operators"

    ''' <summary>
    ''' Lets a form be passed wherever a DALDATORBaseClass is expected, and the result is BaseUI's
    ''' BaseClass. A Nothing form raises NullReferenceException, because BaseClass is read from it.
    ''' </summary>
    Public Shared Widening Operator CType(vDALDATORBaseForm As DALDATORBaseForm) As DALDATORBaseClass
        Return vDALDATORBaseForm.BaseClass
    End Operator

    ''' <summary>
    ''' Nothing on either side gives False, so the matching &lt;&gt; gives True. For example,
    ''' comparing a Nothing form with GetType(Form) gives False for = and True for &lt;&gt;.
    ''' Otherwise the result comes from DALDATORBaseClass's own = with a Type.
    ''' </summary>
    Public Shared Operator =(vDALDATORBaseForm As DALDATORBaseForm, vType As Type) As Boolean
        If vDALDATORBaseForm Is Nothing OrElse vType Is Nothing Then Return False
        Return vDALDATORBaseForm.BaseClass = vType
    End Operator
    Public Shared Operator <>(vDALDATORBaseForm As DALDATORBaseForm, vType As Type) As Boolean
        Return Not (vDALDATORBaseForm = vType)
    End Operator

    ''' <summary>
    ''' Follows the same Nothing rule as the Type overload. The actual comparison is
    ''' DALDATORBaseClass's = with a Control.
    ''' </summary>
    Public Shared Operator =(vDALDATORBaseForm As DALDATORBaseForm, vControl As Control) As Boolean
        If vDALDATORBaseForm Is Nothing OrElse vControl Is Nothing Then Return False
        Return vDALDATORBaseForm.BaseClass = vControl
    End Operator
    Public Shared Operator <>(vDALDATORBaseForm As DALDATORBaseForm, vControl As Control) As Boolean
        Return Not (vDALDATORBaseForm = vControl)
    End Operator
#End Region

#Region "IErrorEvents"
    Public Event _EError(sender As Object, e As ErrorEventArgs) Implements IErrorEvents._EError
    Protected Overridable Sub OnError(e As ErrorEventArgs) Implements IErrorEvents.OnError
        ' Marshalled the same way as OnGuiUpdateTimerEnabledChanged. _EError is the class's
        ' designer default event.
        If Basics.Invokable(Me) Then Invoke(New IErrorEvents.OnErrorDelegate(AddressOf OnError), e) Else RaiseEvent _EError(Me, e)
    End Sub
#End Region

#Region "IBaseSettingsEvent"
    Public Event _ESettingsLoaded(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsLoaded
    Protected Overridable Sub OnSettingsLoaded(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
        ' Raised directly, without the Invokable check, so when settings load or save off the UI
        ' thread, handlers that touch controls must marshal the call themselves.
        RaiseEvent _ESettingsLoaded(Me, e)
    End Sub

    Public Event _ESettingsSaving(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsSaving
    Protected Overridable Sub OnSettingsSaving(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsSaving
        RaiseEvent _ESettingsSaving(Me, e)
    End Sub

#End Region

#Region "IBaseUIEvent"
    Public Event _EElementEventBegin(sender As Object, e As EventBeginEventArgs) Implements IBaseUIEvent._EElementEventBegin
    Protected Overridable Sub OnElementEventBegin(sender As Object, e As EventBeginEventArgs) Implements IBaseUIEvent.OnElementEventBegin
        ' Element events pass on the original sender instead of Me, so handlers see the element
        ' that fired, not the form.
        RaiseEvent _EElementEventBegin(sender, e)
    End Sub

    Public Event _EElementEventEnd(sender As Object, e As System.EventArgs) Implements IBaseUIEvent._EElementEventEnd
    Protected Overridable Sub OnElementEventEnd(sender As Object, e As System.EventArgs) Implements IBaseUIEvent.OnElementEventEnd
        RaiseEvent _EElementEventEnd(sender, e)
    End Sub

    Public Event _EElementEvent(sender As Object, e As Object) Implements IBaseUIEvent._EElementEvent
    Protected Overridable Sub OnElementEvent(sender As Object, ByVal e As Object) Implements IBaseUIEvent.OnElementEvent
        RaiseEvent _EElementEvent(sender, e)
    End Sub

    Public Event _EGuiUpdating(sender As Object, e As GuiUpdatingEventArgs) Implements IBaseUIEvent._EGuiUpdating
    Protected Overridable Sub OnGuiUpdating(e As GuiUpdatingEventArgs) Implements IBaseUIEvent.OnGuiUpdating
        ' Unlike the element events, GUI-updating notifications always report the form as sender.
        RaiseEvent _EGuiUpdating(Me, e)
    End Sub

#End Region
#Region "IBaseClass"

#Region "Overrides"
    Private Sub SetBaseClass(value As DALDATORBaseClass)

    End Sub

    Private Sub SetBaseClassEx(value As IBaseClassEx)
        ' BaseUI keeps the value, and the BaseClassEx property and NewDaldatorForm read it back
        ' from there.
        BaseUI.SetBaseClassEx(value)
    End Sub

#End Region

#Region "Base"
    Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass
        Get
            Return BaseUI.BaseClass
        End Get
    End Property

    Protected Overridable ReadOnly Property BaseClassEx As IBaseClassEx
        Get
            Return BaseUI.BaseClassEx
        End Get
    End Property

    Public Overridable ReadOnly Property IsError As Boolean
        Get
            Return BaseUI.IsError
        End Get
    End Property

    ''' <summary>
    ''' Shadows Form.IsDisposed. Code holding a Form or Control reference reads the framework flag,
    ''' while code holding this type or IBaseForm reads BaseUI's, and the two can differ.
    ''' </summary>
    Public Shadows ReadOnly Property IsDisposed As Boolean Implements IBaseForm.IsDisposed
        Get
            Return BaseUI.IsDisposed
        End Get
    End Property

    Protected Overridable ReadOnly Property IsDisposing As Boolean
        Get
            Return BaseUI.IsDisposing
        End Get
    End Property

    Friend Overridable ReadOnly Property IsClosing As Boolean
        Get
            Return BaseUI.IsClosing
        End Get
    End Property
#End Region
#End Region
#Region "IBaseUI"

#Region "Overrides"
    Private Sub SetBaseUI(value As IBaseUI) Implements IBaseUI.SetBaseUI
        ' Only DALDATORBaseUI is accepted. Another IBaseUI implementation raises
        ' InvalidCastException, and the casts elsewhere in this class rely on this type.
        _vBaseUI = CType(value, DALDATORBaseUI)
    End Sub
#End Region

#Region "Base"
    Public Overridable Sub SetBaseType(value As Type) Implements IBaseUI.SetBaseType
        BaseUI.SetBaseType(value)
    End Sub

    <Browsable(True)>
    Public Overridable ReadOnly Property BaseType As Type Implements IBaseUI.BaseType
        Get
            Return BaseUI.BaseType
        End Get
    End Property

    <Browsable(True)>
    Public Overridable ReadOnly Property IsInstance As Boolean Implements IBaseUI.IsInstance
        Get
            Return BaseUI.IsInstance
        End Get
    End Property

    <Browsable(True)>
    Public Overridable ReadOnly Property IsInherited As Boolean Implements IBaseUI.IsInherited
        Get
            Return BaseUI.IsInherited
        End Get
    End Property

    ''' <summary>
    ''' Typed as IBaseUI although the field is a DALDATORBaseUI, which is why members that need
    ''' DALDATORBaseUI-only methods cast it back.
    ''' </summary>
    Public ReadOnly Property BaseUI As IBaseUI
        Get
            Return _vBaseUI
        End Get
    End Property
#End Region
#End Region

#Region "IBaseUIFunction"
    Public Overridable Sub UpgradeBindingEvents() Implements IBaseUIFunction.UpgradeBindingEvents
        BaseUI.UpgradeBindingEvents()
    End Sub

    Public Overridable Sub BindElements(vArray As IEnumerable(Of Object)) Implements IBaseUIFunction.BindElements
        CType(BaseUI, IBaseUIFunction).BindElements(vArray)
    End Sub

    Public Overridable Sub BindElements() Implements IBaseUIFunction.BindElements
        CType(BaseUI, IBaseUIFunction).BindElements()
    End Sub

    Public Overridable Sub ReleaseElements() Implements IBaseUIFunction.ReleaseElements
        BaseUI.ReleaseElements()
    End Sub

    Public Overridable Sub SetElementsEventsEnabled(value As Boolean) Implements IBaseUIFunction.SetElementsEventsEnabled
        BaseUI.SetElementsEventsEnabled(value)
    End Sub

    Public Sub DisableElementsEvents() Implements IBaseUIFunction.DisableElementsEvents
        BaseUI.DisableElementsEvents()
    End Sub

    Public Sub EnableElementsEvents() Implements IBaseUIFunction.EnableElementsEvents
        BaseUI.EnableElementsEvents()
    End Sub

    Public Sub PerformEvent(vElement As Object, e As Object) Implements IBaseUIFunction.PerformEvent
        BaseUI.PerformEvent(vElement, e)
    End Sub

    Public Overridable Sub UpdateGui() Implements IBaseUIFunction.UpdateGui
        CType(BaseUI, IBaseUIFunction).UpdateGui()
    End Sub

    Public Overridable Sub UpdateGui(vCauser As Object, e As Object) Implements IBaseUIFunction.UpdateGui
        CType(BaseUI, IBaseUIFunction).UpdateGui(vCauser, e)
    End Sub

    Public Overridable Sub UpdateGui(vCauser As Object) Implements IBaseUIFunction.UpdateGui
        CType(BaseUI, IBaseUIFunction).UpdateGui(vCauser)
    End Sub

    Public Overridable Sub BeginUpdateGui() Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui()
    End Sub

    Public Overridable Sub BeginUpdateGui(vCauser As Object, e As Object) Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser, e)
    End Sub

    Public Overridable Sub BeginUpdateGui(vCauser As Object) Implements IBaseUIFunction.BeginUpdateGui
        CType(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser)
    End Sub

    Public Overridable Sub SetGuiEnabled(value As Boolean) Implements IBaseUIFunction.SetGuiEnabled
        BaseUI.SetGuiEnabled(value)
    End Sub

    Public Overridable Sub IgnoreNextGuiUpdate() Implements IBaseUIFunction.IgnoreNextGuiUpdate
        BaseUI.IgnoreNextGuiUpdate()
    End Sub

    Friend Overridable Sub SetGuiUpdateEnabled(value As Boolean) Implements IBaseUIFunction.SetGuiUpdateEnabled
        BaseUI.SetGuiUpdateEnabled(value)
    End Sub

    Public Sub DisableGuiUpdate() Implements IBaseUIFunction.DisableGuiUpdate
        BaseUI.DisableGuiUpdate()
    End Sub

    Public Sub EnableGuiUpdate() Implements IBaseUIFunction.EnableGuiUpdate
        BaseUI.EnableGuiUpdate()
    End Sub

    Public Sub SetErrorMessageBoxEnabled(value As Boolean) Implements IBaseUIFunction.SetErrorMessageBoxEnabled
        ' These switches act on BaseClass, not BaseUI, so they affect whatever BaseClass BaseUI
        ' returns at the time of the call.
        BaseClass.SetErrorMessageBoxEnabled(value)
    End Sub

    Public Sub EnableErrorMessageBox() Implements IBaseUIFunction.EnableErrorMessageBox
        BaseClass.EnableErrorMessageBox()
    End Sub

    Public Sub DisableErrorMessageBox() Implements IBaseUIFunction.DisableErrorMessageBox
        BaseClass.DisableErrorMessageBox()
    End Sub

    Public Sub ShowWaitCursor(value As Cursor) Implements IBaseUIFunction.ShowWaitCursor
        BaseUI.ShowWaitCursor(value)
    End Sub

    Public Sub ShowAppStarting(value As Boolean) Implements IBaseUIFunction.ShowAppStarting
        BaseUI.ShowAppStarting(value)
    End Sub

    Public ReadOnly Property GuiUpdateEnabed As Boolean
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
#End Region

#Region "IBaseUIProperty"
    Public ReadOnly Property ElementsEventsEnabled As Boolean Implements IBaseUIProperty.ElementsEventsEnabled
        Get
            Return BaseUI.ElementsEventsEnabled
        End Get
    End Property

    Public ReadOnly Property GuiEnabled As Boolean
        Get
            Return BaseUI.GuiEnabled
        End Get
    End Property

    ''' <summary>
    ''' Shadows Control.Name, so the value lives in BaseUI. A designer or framework reference typed
    ''' as Control still reads and writes the control's own Name, which this property does not
    ''' update.
    ''' </summary>
    Public Shadows Property Name As String Implements IBaseUIProperty.Name
        Get
            Return BaseUI.Name
        End Get
        Set(value As String)
            BaseUI.Name = value
        End Set
    End Property
#End Region

#Region "IBaseForm"
    Private Sub SetBaseForm(value As IBaseForm) Implements IBaseForm.SetBaseForm

    End Sub

    Public Overridable Sub NewDaldatorForm() Implements IBaseForm.NewDaldatorForm
        ' Hands the form and the BaseClassEx that BaseUI already holds back to BaseUI for set-up.
        ' The third argument is left Nothing.
        CType(BaseUI, DALDATORBaseUI).NewDaldatorUI(Me, BaseUI.BaseClassEx, Nothing)

    End Sub

    Public Overridable ReadOnly Property BaseForm As IBaseForm Implements IBaseForm.BaseForm
        Get
            ' The form serves as its own IBaseForm.
            Return Me
        End Get
    End Property

#End Region

#Region "Form Overrides"
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        Try
            ' The splash screen is shown before MyBase.OnFormClosing raises FormClosing, so it
            ' stays visible while handlers run. The two Try blocks are separate so that a failure
            ' to show it does not stop FormClosing from being raised. Both failures go to SetError
            ' with False instead of propagating.
            BaseClass.ShowSplashScreen(Me, "OnFormClosing")
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
        Try
            MyBase.OnFormClosing(e)
            ' A handler that cancels leaves the form open, so the splash is closed here. When
            ' closing continues, OnFormClosed closes it instead.
            If e.Cancel Then BaseClass.CloseSplashScreen(Me, "OnFormClosing <Canceled>")
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Try
            ' The inner Finally closes the splash even if FormClosed handlers throw, and the outer
            ' Catch then records that exception so it does not leave the method.
            Try
                MyBase.OnFormClosed(e)
            Finally
                BaseClass.CloseSplashScreen(Me, "OnFormClosed")
            End Try
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub

    Protected Overrides Sub OnHandleDestroyed(e As System.EventArgs)
        Try
            ' MyBase raises HandleDestroyed, which also runs the timer re-evaluation handler
            ' above. An exception from either is recorded through SetError rather than thrown
            ' during teardown.
            MyBase.OnHandleDestroyed(e)
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub
#End Region

End Class
End Namespace
