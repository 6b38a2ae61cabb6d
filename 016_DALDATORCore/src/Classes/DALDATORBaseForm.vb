' A Windows Forms base form that hands almost all framework behaviour to one helper object. The
' helper is a DALDATORBaseUI, created in the constructor and kept in _vBaseUI. Properties and UI
' functions go to that helper, and the helper also supplies the BaseClass object that handles
' error reporting, the splash screen and the error message box switch. Each interface callback is
' a private explicit implementation that calls a Protected Overridable On method, which raises the
' matching public event. BaseUI must be set before any other member runs, because every delegation
' reads it without checking.
Option Explicit On
Option Strict On
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Classes
Imports System.Windows.Forms

Namespace Classes
<DebuggerDisplay("{ToString}")> _
<global.System.ComponentModel.DefaultEvent("_EError")> _
<ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")> _
<Global.System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Partial Public Class DALDATORBaseForm
    Implements IBaseForm

    ''' <summary>
    ''' The splash screen is shown before the base class raises FormClosing. Each step has its own
    ''' Try, so a failure while showing the splash screen still lets the base handlers run.
    ''' Exceptions are reported through BaseClass.SetError and are not rethrown.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        Try
            BaseClass.ShowSplashScreen(Me, "OnFormClosing")
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
        Try
            MyBase.OnFormClosing(e)
            ' A cancelled close never reaches OnFormClosed, so the splash screen opened above has
            ' to be closed here. If the close goes ahead, it stays open until OnFormClosed closes
            ' it.
            If e.Cancel Then BaseClass.CloseSplashScreen(Me, "OnFormClosing <Canceled>")
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Try
            ' The inner Finally closes the splash screen even when the base OnFormClosed or a
            ' FormClosed handler throws. That exception then reaches the outer Catch and is
            ' reported instead of leaving the method.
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
            ' The base call raises HandleDestroyed, which also runs this class's own handler that
            ' re-evaluates the timer. An exception from that handler is reported here and not
            ' thrown.
            MyBase.OnHandleDestroyed(e)
        Catch ex As Exception
            BaseClass.SetError(ex, False)
        End Try
    End Sub

#Region "   Events"
#Region "       _EError"
#Region "           Event"
    Public Event _EError(sender As Object, e As ErrorEventArgs) Implements IErrorEvents._EError
#End Region
#Region "           OnError"
    ''' <summary>
    ''' When Basics.Invokable returns True, the same method is called again through Control.Invoke
    ''' with the same argument, and the caller waits for it to finish. The event is raised only in
    ''' the branch where Invokable returns False.
    ''' </summary>
    Protected Overridable Sub OnError(e As ErrorEventArgs)
        If Basics.Invokable(Me) Then
            Invoke(New IErrorEvents.OnErrorDelegate(AddressOf OnError), New Object() {e})
        Else
            RaiseEvent _EError(Me, e)
        End If
    End Sub
#End Region
#Region "           IErrorEvents"
    ''' <summary>
    ''' IErrorEvents.OnError callers come through here into the overridable OnError, so an override
    ''' in a derived form applies to both routes.
    ''' </summary>
    Private Sub OnErrorI(e As ErrorEventArgs) Implements IErrorEvents.OnError
        OnError(e)
    End Sub
#End Region
#End Region
#Region "       _ESettingsLoaded"
#Region "           Event"
    Public Event _ESettingsLoaded(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsLoaded
#End Region
#Region "           OnSettingsLoaded"
    ''' <summary>
    ''' Unlike OnError, no Invoke check is made, so handlers run on whatever thread raised the
    ''' settings event. The same holds for the other settings and element events below.
    ''' </summary>
    Protected Overridable Sub OnSettingsLoaded(e As SettingsEventArgs)
        RaiseEvent _ESettingsLoaded(Me, e)
    End Sub
#End Region
#Region "           IBaseSettingsEvent"
    Private Sub OnSettingsLoadedI(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsLoaded
        OnSettingsLoaded(e)
    End Sub
#End Region
#End Region
#Region "       _ESettingsSaving"
#Region "           Event"
    Public Event _ESettingsSaving(sender As Object, e As SettingsEventArgs) Implements IBaseSettingsEvent._ESettingsSaving
#End Region
#Region "           OnSettingsSaving"
    Protected Overridable Sub OnSettingsSaving(e As SettingsEventArgs)
        RaiseEvent _ESettingsSaving(Me, e)
    End Sub
#End Region
#Region "           IBaseSettingsEvent"
    Private Sub OnSettingsSavingI(e As SettingsEventArgs) Implements IBaseSettingsEvent.OnSettingsSaving
        OnSettingsSaving(e)
    End Sub
#End Region
#End Region
#Region "       _EElementEventBeginEvent"
#Region "           Event"
    Public Event _EElementEventBegin(sender As Object, e As EventBeginEventArgs) Implements IBaseUIEvent._EElementEventBegin
#End Region
#Region "           OnElementEventBegin"
    ''' <summary>
    ''' The sender is passed through instead of Me, so handlers see the element that started the
    ''' event, not the form.
    ''' </summary>
    Protected Overridable Sub OnElementEventBegin(sender As Object, e As EventBeginEventArgs)
        RaiseEvent _EElementEventBegin(sender, e)
    End Sub
#End Region
#Region "           IBaseUIEvent"
    Private Sub OnElementEventBeginI(sender As Object, e As EventBeginEventArgs) Implements IBaseUIEvent.OnElementEventBegin
        OnElementEventBegin(sender, e)
    End Sub
#End Region
#End Region
#Region "       _EElementEventEndEvent"
#Region "           Event"
    Public Event _EElementEventEnd(sender As Object, e As System.EventArgs) Implements IBaseUIEvent._EElementEventEnd
#End Region
#Region "           OnElementEventEnd"
    Protected Overridable Sub OnElementEventEnd(sender As Object, e As System.EventArgs)
        RaiseEvent _EElementEventEnd(sender, e)
    End Sub
#End Region
#Region "           IBaseUIEvent"
    Private Sub OnElementEventEndI(sender As Object, e As System.EventArgs) Implements IBaseUIEvent.OnElementEventEnd
        OnElementEventEnd(sender, e)
    End Sub
#End Region
#End Region
#Region "       _EElementEventEvent"
#Region "           Event"
    Public Event _EElementEvent(sender As Object, e As Object) Implements IBaseUIEvent._EElementEvent
#End Region
#Region "           OnElementEvent"
    ''' <summary>
    ''' The argument is typed Object, so handlers must cast it to whatever type the raiser passed.
    ''' </summary>
    Protected Overridable Sub OnElementEvent(sender As Object, e As Object)
        RaiseEvent _EElementEvent(sender, e)
    End Sub
#End Region
#Region "           IBaseUIEvent"
    Private Sub OnElementEventI(sender As Object, e As Object) Implements IBaseUIEvent.OnElementEvent
        OnElementEvent(sender, e)
    End Sub
#End Region
#End Region
#Region "       _EGuiUpdatingEvent"
#Region "           Event"
    Public Event _EGuiUpdating(sender As Object, e As GuiUpdatingEventArgs) Implements IBaseUIEvent._EGuiUpdating
#End Region
#Region "           OnGuiUpdating"
    ''' <summary>
    ''' Raised with the form as sender, on the calling thread, with no marshalling.
    ''' </summary>
    Protected Overridable Sub OnGuiUpdating(e As GuiUpdatingEventArgs)
        RaiseEvent _EGuiUpdating(Me, e)
    End Sub
#End Region
#Region "           IBaseUIEvent"
    Private Sub OnGuiUpdatingI(e As GuiUpdatingEventArgs) Implements IBaseUIEvent.OnGuiUpdating
        OnGuiUpdating(e)
    End Sub
#End Region
#End Region
#End Region
#Region "   Setter"
#Region "       BaseClass"
#Region "           SetBaseClass"
    Private Sub SetBaseClass(value As DALDATORBaseClass) Implements IBaseClassEx.SetBaseClass
        'Ref: "Class Interface"
    End Sub
#End Region
#Region "           SetBaseClassEx"
    ''' <summary>
    ''' The value goes to the helper, which is where BaseClass and BaseClassEx read it back from
    ''' later.
    ''' </summary>
    Private Sub SetBaseClassEx(value As IBaseClassEx) Implements IBaseClassEx.SetBaseClassEx, DALDATOR.Core.INTERFACEs.IBaseUI.SetBaseClassEx
        BaseUI.SetBaseClassEx(value)
    End Sub
#End Region
#End Region
#End Region
#Region "   Interface"
#Region "       IBaseUI"
#Region "           SetBaseUI"
    Private Sub SetBaseUI(value As INTERFACEs.IBaseUI) Implements IBaseUI.SetBaseUI
        ' DirectCast throws InvalidCastException for any IBaseUI that is not a DALDATORBaseUI.
        ' Nothing is stored as Nothing.
        _vBaseUI = DirectCast(value, DALDATORBaseUI)
    End Sub
#End Region
#End Region
#Region "       IBaseForm"
#Region "           SetBaseForm"
    Private Sub SetBaseForm(value As IBaseForm) Implements IBaseForm.SetBaseForm
        'Ref: "Class Interface"
    End Sub
#End Region
#Region "           NewDaldatorForm"
    Public Overridable Sub NewDaldatorForm() Implements IBaseForm.NewDaldatorForm
        ' _vBaseUI is always a DALDATORBaseUI, so this cast succeeds once SetBaseUI has run. The
        ' call passes the form, the helper's current BaseClassEx and Nothing as the third
        ' argument.
        DirectCast(BaseUI, DALDATORBaseUI).NewDaldatorUI(Me, BaseUI.BaseClassEx, Nothing)
    End Sub
#End Region
#End Region
#Region "       IBaseUIHelper"
#Region "           SetBaseType"
    Public Overridable Sub SetBaseType(value As Type) Implements IBaseUI.SetBaseType
        BaseUI.SetBaseType(value)
    End Sub
#End Region
#Region "           UpgradeBindingEvents"
    Public Overridable Sub UpgradeBindingEvents() Implements IBaseUIFunction.UpgradeBindingEvents
        BaseUI.UpgradeBindingEvents()
    End Sub
#End Region
#End Region
#Region "       IBaseUIFunction"
#Region "           BindElements"
    Public Overridable Sub BindElements(vArray As IEnumerable(Of Object)) Implements IBaseUIFunction.BindElements
        ' Both overloads reach the helper through its IBaseUIFunction view. vArray is passed on
        ' unchanged.
        DirectCast(BaseUI, IBaseUIFunction).BindElements(vArray)
    End Sub
    Public Overridable Sub BindElements() Implements IBaseUIFunction.BindElements
        DirectCast(BaseUI, IBaseUIFunction).BindElements()
    End Sub
#End Region
#Region "           ReleaseElements"
    Public Overridable Sub ReleaseElements() Implements IBaseUIFunction.ReleaseElements
        BaseUI.ReleaseElements()
    End Sub
#End Region
#Region "           SetElementsEventsEnabled"
    Public Overridable Sub SetElementsEventsEnabled(value As Boolean) Implements IBaseUIFunction.SetElementsEventsEnabled
        BaseUI.SetElementsEventsEnabled(value)
    End Sub
#End Region
#Region "           DisableElementsEvents"
    ''' <summary>
    ''' These shortcuts are not Overridable and call the helper directly, so an override of
    ''' SetElementsEventsEnabled does not intercept them.
    ''' </summary>
    Public Sub DisableElementsEvents() Implements IBaseUIFunction.DisableElementsEvents
        BaseUI.DisableElementsEvents()
    End Sub
#End Region
#Region "           EnableElementsEvents"
    Public Sub EnableElementsEvents() Implements IBaseUIFunction.EnableElementsEvents
        BaseUI.EnableElementsEvents()
    End Sub
#End Region
#Region "           PerformEvent"
    Public Sub PerformEvent(vElement As Object, e As Object) Implements IBaseUIFunction.PerformEvent
        BaseUI.PerformEvent(vElement, e)
    End Sub
#End Region
#Region "           UpdateGui"
    Public Overridable Sub UpdateGui() Implements IBaseUIFunction.UpdateGui
        ' All three UpdateGui overloads, and the BeginUpdateGui overloads below, pass their causer
        ' and argument to the helper unchanged.
        DirectCast(BaseUI, IBaseUIFunction).UpdateGui()
    End Sub
    Public Overridable Sub UpdateGui(vCauser As Object, e As Object) Implements IBaseUIFunction.UpdateGui
        DirectCast(BaseUI, IBaseUIFunction).UpdateGui(vCauser, e)
    End Sub
    Public Overridable Sub UpdateGui(vCauser As Object) Implements IBaseUIFunction.UpdateGui
        DirectCast(BaseUI, IBaseUIFunction).UpdateGui(vCauser)
    End Sub
#End Region
#Region "           BeginUpdateGui"
    Public Overridable Sub BeginUpdateGui() Implements IBaseUIFunction.BeginUpdateGui
        DirectCast(BaseUI, IBaseUIFunction).BeginUpdateGui()
    End Sub
    Public Overridable Sub BeginUpdateGui(vCauser As Object, e As Object) Implements IBaseUIFunction.BeginUpdateGui
        DirectCast(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser, e)
    End Sub
    Public Overridable Sub BeginUpdateGui(vCauser As Object) Implements IBaseUIFunction.BeginUpdateGui
        DirectCast(BaseUI, IBaseUIFunction).BeginUpdateGui(vCauser)
    End Sub
#End Region
#Region "           SetGuiEnabled"
    Public Overridable Sub SetGuiEnabled(value As Boolean) Implements IBaseUIFunction.SetGuiEnabled
        BaseUI.SetGuiEnabled(value)
    End Sub
#End Region
#Region "           IgnoreNextGuiUpdate"
    Public Overridable Sub IgnoreNextGuiUpdate() Implements IBaseUIFunction.IgnoreNextGuiUpdate
        BaseUI.IgnoreNextGuiUpdate()
    End Sub
#End Region
#Region "           SetGuiUpdateEnabled"
    ''' <summary>
    ''' This is Friend, so it can only be called inside the assembly. DisableGuiUpdate and
    ''' EnableGuiUpdate are public and go straight to the helper, so they also bypass any override
    ''' of this method.
    ''' </summary>
    Friend Overridable Sub SetGuiUpdateEnabled(value As Boolean) Implements IBaseUIFunction.SetGuiUpdateEnabled
        BaseUI.SetGuiUpdateEnabled(value)
    End Sub
    Public Sub DisableGuiUpdate() Implements IBaseUIFunction.DisableGuiUpdate
        BaseUI.DisableGuiUpdate()
    End Sub
    Public Sub EnableGuiUpdate() Implements IBaseUIFunction.EnableGuiUpdate
        BaseUI.EnableGuiUpdate()
    End Sub
#End Region
#Region "           SetErrorMessageBoxEnabled"
    Public Sub SetErrorMessageBoxEnabled(value As Boolean) Implements IBaseUIFunction.SetErrorMessageBoxEnabled
        ' The error message box switches act on BaseClass, not on the helper. That is the same
        ' object OnFormClosing and OnFormClosed report their exceptions to.
        BaseClass.SetErrorMessageBoxEnabled(value)
    End Sub
#End Region
#Region "           EnableErrorMessageBox"
    Public Sub EnableErrorMessageBox() Implements IBaseUIFunction.EnableErrorMessageBox
        BaseClass.EnableErrorMessageBox()
    End Sub
#End Region
#Region "           DisableErrorMessageBox"
    Public Sub DisableErrorMessageBox() Implements IBaseUIFunction.DisableErrorMessageBox
        BaseClass.DisableErrorMessageBox()
    End Sub
#End Region
#Region "           ShowWaitCursor"
    Public Sub ShowWaitCursor(value As Cursor) Implements IBaseUIFunction.ShowWaitCursor
        BaseUI.ShowWaitCursor(value)
    End Sub
#End Region
#Region "           ShowAppStarting"
    Public Sub ShowAppStarting(value As Boolean) Implements IBaseUIFunction.ShowAppStarting
        BaseUI.ShowAppStarting(value)
    End Sub
#End Region
#End Region
#Region "       IBaseUIReadOnly"
#Region "           GuiUpdateEnabed"
    Public ReadOnly Property GuiUpdateEnabed As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiUpdateEnabed
        Get
            ' This is a read-only view of the helper's flag; the form keeps no copy.
            Return BaseUI.GuiUpdateEnabed
        End Get
    End Property
#End Region
#End Region
#End Region
#Region "   Functions"
#Region "       ControlFunctions"
#Region "           CheckIfCritical"
    Public Overridable Sub CheckIfCritical() Implements IBaseUIFunction.CheckIfCritical
        BaseUI.CheckIfCritical()
    End Sub
#End Region
#Region "           IsCritical"
    Public Overridable Function IsCritical() As Boolean Implements IBaseUIFunction.IsCritical
        Return BaseUI.IsCritical()
    End Function
#End Region
#End Region
#Region "       CoreFunctions"
#Region "           SetGuiUpdateTimerEnabled"
    ''' <summary>
    ''' CheckIfCritical runs before the helper is asked to change the timer, so its effects,
    ''' including any override in a derived form, come first. The default interval of 100 is passed
    ''' on unchanged.
    ''' </summary>
    Public Overridable Sub SetGuiUpdateTimerEnabled(vEnabled As Boolean, Optional vInterval As Integer = 100) Implements IBaseUIFunction.SetGuiUpdateTimerEnabled
        CheckIfCritical()
        DirectCast(BaseUI, IBaseUIFunction).SetGuiUpdateTimerEnabled(vEnabled, vInterval)
    End Sub
#End Region
#Region "           EnableGuiUpdateTimer"
    Public Overridable Sub EnableGuiUpdateTimer(Optional vInterval As Integer = 100) Implements IBaseUIFunction.EnableGuiUpdateTimer
        ' This follows the same order as SetGuiUpdateTimerEnabled: first the critical check, then
        ' the helper call with the interval unchanged.
        CheckIfCritical()
        DirectCast(BaseUI, IBaseUIFunction).EnableGuiUpdateTimer(vInterval)
    End Sub
#End Region
#Region "           DisableGuiUpdateTimer"
    Public Overridable Sub DisableGuiUpdateTimer() Implements IBaseUIFunction.DisableGuiUpdateTimer
        CheckIfCritical()
        BaseUI.DisableGuiUpdateTimer()
    End Sub
#End Region
#Region "           GuiUpdateTimerEnabled"
    Public Overridable ReadOnly Property GuiUpdateTimerEnabled As Boolean Implements IBaseUIFunction.GuiUpdateTimerEnabled
        Get
            ' A critical state hides the helper's timer state. For example, if the helper's timer
            ' is running but IsCritical returns True, the property still reads False.
            If IsCritical() Then
                Return False
            Else
                Return BaseUI.GuiUpdateTimerEnabled
            End If
        End Get
    End Property
#End Region
#Region "           _EGuiUpdateTimerEnabledChanged"
#Region "                   Event"
    Public Event _EGuiUpdateTimerEnabledChanged(sender As Object, e As System.EventArgs) Implements IBaseUIFunction._EGuiUpdateTimerEnabledChanged
#End Region
#Region "                   OnGuiUpdateTimerEnabledChanged"
    Protected Sub OnGuiUpdateTimerEnabledChanged(e As System.EventArgs) Implements IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
        ' This uses the same Invoke routing as OnError. Because it directly implements the
        ' interface member and is not Overridable, derived forms cannot change this path.
        If Basics.Invokable(Me) Then
            Invoke(New IBaseUIFunction.OnGuiUpdateTimerEnabledChangedDelegate(AddressOf OnGuiUpdateTimerEnabledChanged), New Object() {e})
        Else
            RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
        End If
    End Sub
#End Region
#End Region
#End Region
#End Region
#Region "   Eventhandler"
    ''' <summary>
    ''' Any change in visibility, enabled state, window handle or disposal makes the helper decide
    ''' again whether its timer should run. For example, hiding the form raises VisibleChanged and
    ''' leads to a re-evaluation.
    ''' </summary>
    Private Sub DALDATORBaseUserControl_CriticalEventChanged(sender As Object, e As System.EventArgs) Handles MyBase.Disposed, MyBase.VisibleChanged, MyBase.HandleDestroyed, MyBase.HandleCreated, MyBase.EnabledChanged
        DirectCast(BaseUI, DALDATORBaseUI).EvaluateGuiUpdateTimerEnabled()
    End Sub
#End Region
#Region "   Properties"
#Region "       BaseClass"
    Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass Implements IBaseClassEx.BaseClass, DALDATOR.Core.INTERFACEs.IBaseUI.BaseClass
        Get
            ' BaseClass is read through the helper on every access, so after SetBaseClassEx the
            ' form at once reports the new value.
            Return BaseUI.BaseClass
        End Get
    End Property
    Protected Overridable ReadOnly Property BaseClassEx As IBaseClassEx Implements IBaseClassEx.BaseClassEx, DALDATOR.Core.INTERFACEs.IBaseUI.BaseClassEx
        Get
            Return BaseUI.BaseClassEx
        End Get
    End Property
#End Region
#Region "       IsError"
    Public Overridable ReadOnly Property IsError As Boolean Implements IBaseClassHelpers.IsError, DALDATOR.Core.INTERFACEs.IBaseUI.IsError
        Get
            ' This flag, like IsDisposing and IsClosing below, is the helper's state and not the
            ' Windows Forms state of the form.
            Return BaseUI.IsError
        End Get
    End Property
#End Region
#Region "       IsDisposed"
    ''' <summary>
    ''' Overloads hides Control.IsDisposed by name and does not override it. Code that holds the
    ''' form as a Form or Control reads the Windows Forms value. Code that holds it as
    ''' DALDATORBaseForm reads the helper's value.
    ''' </summary>
    Public Overloads ReadOnly Property IsDisposed As Boolean Implements IBaseForm.IsDisposed, DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed, DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposed
        Get
            Return BaseUI.IsDisposed
        End Get
    End Property
#End Region
#Region "       IsDisposing"
    Protected Overridable ReadOnly Property IsDisposing As Boolean Implements IBaseClassEx.IsDisposing, DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposing
        Get
            Return BaseUI.IsDisposing
        End Get
    End Property
#End Region
#Region "       IsClosing"
    Friend Overridable ReadOnly Property IsClosing As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsClosing
        Get
            Return BaseUI.IsClosing
        End Get
    End Property
#End Region
#Region "       BaseType"
    ''' <summary>
    ''' These type properties are shown in the designer's property grid, but their values come from
    ''' the helper.
    ''' </summary>
    <Global.System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property BaseType As Type Implements IBaseType.BaseType
        Get
            Return (BaseUI.BaseType)
        End Get
    End Property
#End Region
#Region "       IsInstance"
    <Global.System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property IsInstance As Boolean Implements IBaseType.IsInstance
        Get
            Return BaseUI.IsInstance
        End Get
    End Property
#End Region
#Region "       IsInherited"
    <Global.System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property IsInherited As Boolean Implements IBaseType.IsInherited
        Get
            Return BaseUI.IsInherited
        End Get
    End Property
#End Region
#Region "       BaseUI"
    ''' <summary>
    ''' The field is exposed typed as IBaseUI. Members that exist only on DALDATORBaseUI need a cast
    ''' back, as NewDaldatorForm and the event handler do.
    ''' </summary>
    Public ReadOnly Property BaseUI As IBaseUI Implements IBaseForm.BaseUI
        Get
            Return _vBaseUI
        End Get
    End Property


    ''' <summary>
    ''' WithEvents lets methods attach to the helper's events with Handles clauses. Assigning a new
    ''' helper detaches those handlers from the old one.
    ''' </summary>
    Private WithEvents _vBaseUI As DALDATORBaseUI
#End Region
#Region "       BaseForm"
    Public Overridable ReadOnly Property BaseForm As IBaseForm Implements IBaseForm.BaseForm
        Get
            ' The form is its own BaseForm.
            Return Me
        End Get
    End Property
#End Region
#Region "       ElementsEventsEnabled"
    Public ReadOnly Property ElementsEventsEnabled As Boolean Implements IBaseUIProperty.ElementsEventsEnabled
        Get
            Return BaseUI.ElementsEventsEnabled
        End Get
    End Property
#End Region
#Region "       GuiEnabled"
    Public ReadOnly Property GuiEnabled As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiEnabled
        Get
            Return BaseUI.GuiEnabled
        End Get
    End Property
#End Region
#Region "       Name"
    ''' <summary>
    ''' Like IsDisposed, this hides Control.Name by name. Code holding the form as this type reads
    ''' and writes the helper's Name, while code holding it as a Control works with the Windows
    ''' Forms value.
    ''' </summary>
    Public Overloads Property Name As String Implements IBaseUIProperty.Name
        Get
            Return BaseUI.Name
        End Get
        Set(value As String)
            BaseUI.Name = value
        End Set
    End Property
#End Region
#End Region
#Region "   Public Sub"
#Region "       New"
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        SetBaseUI(New DALDATORBaseUI(Me))
        ' The default caption is set before InitializeComponent, so any Text assigned there
        ' replaces it.
        Text = Helper.Strings.BelriLorTechnologiesGmbHStringBuilder("BaseForm")
        InitializeComponent()
        ' This is an Overridable call made from the constructor. An override in a derived form
        ' therefore runs before the derived constructor body and its field initializers.
        ' NewDaldatorForm must run after InitializeComponent, so the designer-built controls
        ' already exist when the helper is set up.
        NewDaldatorForm()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
#End Region
#Region "       ToString"
    Public Overrides Function ToString() As String
        ' The DebuggerDisplay attribute uses ToString, so the debugger shows the helper's text for
        ' the form.
        Return BaseUI.ToString
    End Function
#End Region
#Region "       Conversion Operator"
    ''' <summary>
    ''' The conversion lets a form be passed wherever a DALDATORBaseClass is expected. Converting
    ''' Nothing throws NullReferenceException, because BaseClass is read from it.
    ''' </summary>
    Public Shared Widening Operator CType(vDALDATORBaseForm As DALDATORBaseForm) As DALDATORBaseClass
        'Ref: "Class Interface"
        Return vDALDATORBaseForm.BaseClass
    End Operator
#End Region
#Region "       Comparison Operator"
#Region "           "" = vType"""
    Public Shared Operator =(vDALDATORBaseForm As DALDATORBaseForm, vType As Type) As Boolean
        ' Returns False if either side is Nothing. Otherwise the comparison is the one defined by
        ' DALDATORBaseClass against a Type.
        Return If(vDALDATORBaseForm Is Nothing OrElse vType Is Nothing, False, vDALDATORBaseForm.BaseClass = vType)
    End Operator
#End Region
#Region "           "" <> vType"""
    Public Shared Operator <>(vDALDATORBaseForm As DALDATORBaseForm, vType As Type) As Boolean
        ' This negates the = operator, so Nothing on either side gives True. For example, a form
        ' compared with a Type of Nothing: = returns False, so <> returns True.
        Return Not vDALDATORBaseForm = vType
    End Operator

#End Region
#Region "           "" = vControl"""
    Public Shared Operator =(vDALDATORBaseForm As DALDATORBaseForm, vControl As System.Windows.Forms.Control) As Boolean
        ' Casting the Control up to Component makes overload resolution pick the DALDATORBaseClass
        ' operator that takes a Component. Nothing on either side gives False.
        Return If(vDALDATORBaseForm Is Nothing OrElse vControl Is Nothing, False, vDALDATORBaseForm.BaseClass = DirectCast(vControl, System.ComponentModel.Component))
    End Operator
#End Region
#Region "           "" <> vControl"""
    Public Shared Operator <>(vDALDATORBaseForm As DALDATORBaseForm, vControl As System.Windows.Forms.Control) As Boolean
        ' The same negation applies against a Control, so a Nothing form or a Nothing control
        ' makes this return True.
        Return Not vDALDATORBaseForm = vControl
    End Operator
#End Region
#End Region
#End Region
End Class
End Namespace
