' A Windows Forms user control base that hands nearly all of its behaviour to a DALDATORBaseUI
' helper, which is created in the constructor and kept in one field. Calls for the GUI update
' timer, element binding, GUI updates and status properties are forwarded to that helper, or to
' the BaseClass it exposes. Callers that go through the interfaces reach private implementations,
' which pass control to protected overridable On... methods, and those methods raise the public
' events. Error and timer-state events are moved to the control's thread with Invoke, while the
' other events are raised on the calling thread. Changes to visibility, Enabled, the handle or
' disposal each make the helper re-evaluate its GUI update timer.
Imports DALDATOR.Framework.Core.Classes

Namespace Classes


	''' <summary>
	''' The debugger display calls ToString, which is answered by BaseUI, so the debugger shows the
	''' helper's text. _EError is the designer's default event, and the type converter lets the
	''' property grid expand the control's properties.
	''' </summary>
	<Diagnostics.DebuggerDisplay("{ToString}")>
	<ComponentModel.DefaultEvent("_EError")>
	<Drawing.ToolboxBitmap("C:\DALDATOR\FrameWork\Core\Control\Resources\LUMA16x16.png")>
	<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))>
	Public Class DALDATORBaseUserControl : Implements INTERFACEs.IBaseUserControl


#Region "INTERFACE IBaseUIFunction"


		''' <summary>
		''' CheckIfCritical runs before the request is forwarded. Whatever it does in a critical
		''' state therefore happens before BaseUI changes the timer. The enable and disable methods
		''' below follow the same order.
		''' </summary>
		Public Overridable Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100) Implements INTERFACEs.IBaseUIFunction.SetGuiUpdateTimerEnabled
			CheckIfCritical()
			Me.BaseUI.SetGuiUpdateTimerEnabled(vEnabled, vInterval)

		End Sub

		Public Overridable Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100) Implements INTERFACEs.IBaseUIFunction.EnableGuiUpdateTimer
			CheckIfCritical()
			Me.BaseUI.EnableGuiUpdateTimer(vInterval)

		End Sub

		Public Overridable Sub DisableGuiUpdateTimer() Implements INTERFACEs.IBaseUIFunction.DisableGuiUpdateTimer
			CheckIfCritical()
			Me.BaseUI.DisableGuiUpdateTimer()

		End Sub

		Public Overridable ReadOnly Property GuiUpdateTimerEnabled As Boolean Implements INTERFACEs.IBaseUIFunction.GuiUpdateTimerEnabled
			Get
				' This getter uses IsCritical instead of CheckIfCritical. Reading the property in
				' a critical state returns False and does not ask BaseUI.
				If IsCritical() Then Return False
				Return Me.BaseUI.GuiUpdateTimerEnabled
			End Get
		End Property

		Public Event _EGuiUpdateTimerEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIFunction._EGuiUpdateTimerEnabledChanged

		Protected Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs)
			' When Basics.Invokable reports True, the method calls itself again through
			' Control.Invoke and this call exits. The event is then raised inside the invoked
			' call, on the thread that owns the control's handle, and the caller waits until it
			' finishes.
			If Basics.Invokable(Me) Then
				Invoke(New INTERFACEs.IBaseUIFunction.OnGuiUpdateTimerEnabledChangedDelegate(AddressOf OnGuiUpdateTimerEnabledChanged), e) : Exit Sub
			End If
			RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
		End Sub

		''' <summary>
		''' This private implementation is the interface entry point. It routes to the protected
		''' overridable method, so a derived control can override the behaviour even when callers
		''' use the interface.
		''' </summary>
		Private Sub IBaseUIFunction_OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
			OnGuiUpdateTimerEnabledChanged(e)
		End Sub

		''' <summary>
		''' Each of these changes (visibility, enabling, handle creation or loss, disposal) can
		''' change whether timed updates may run, so the timer state is re-evaluated every time. The
		''' DirectCast requires BaseUI to be a DALDATORBaseUI, which the constructor sets.
		''' </summary>
		Private Sub DALDATORBaseUserControl_CriticalEventChanged(sender As Object, e As System.EventArgs) Handles Me.Disposed, Me.VisibleChanged, Me.HandleDestroyed, Me.HandleCreated, Me.EnabledChanged
			DirectCast(Me.BaseUI, DALDATORBaseUI).EvaluateGuiUpdateTimerEnabled()
		End Sub

#End Region

#Region "Variablen"

		''' <summary>
		''' This is the single helper behind every forwarding member. The constructor assigns it,
		''' and it is Nothing until then. WithEvents allows the helper's events to be handled with
		''' Handles clauses.
		''' </summary>
		Private WithEvents _vBaseUI As DALDATORBaseUI


#End Region

#Region "Konstruktor"

		Sub New()

			' BaseUI has to exist before InitializeComponent runs. Members such as the shadowed
			' Name and the handlers for critical events read BaseUI, and any of them used during
			' designer setup would fail on Nothing.
			SetBaseUI(New DALDATORBaseUI(Me))

			' Dieser Aufruf ist für den Designer erforderlich.
			Me.InitializeComponent()

		End Sub

		''' <summary>
		''' ToString is answered by the helper, and the DebuggerDisplay attribute uses the same
		''' text.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Me.BaseUI.ToString
		End Function

		''' <summary>
		''' This conversion lets the control be passed wherever a DALDATORBaseClass is expected. The
		''' operand must not be Nothing, because its BaseClass is read directly.
		''' </summary>
		Public Shared Widening Operator CType(vDALDATORBaseUserControl As DALDATORBaseUserControl) As DALDATORBaseClass
			Return vDALDATORBaseUserControl.BaseClass
		End Operator

		''' <summary>
		''' Either side being Nothing gives False, so two Nothing operands are not equal. The
		''' comparison itself is left to DALDATORBaseClass's operator.
		''' </summary>
		Public Shared Operator =(vDALDATORBaseUserControl As DALDATORBaseUserControl, vType As Type) As Boolean
			If vDALDATORBaseUserControl Is Nothing OrElse vType Is Nothing Then Return False
			Return vDALDATORBaseUserControl.BaseClass = vType
		End Operator

		Public Shared Operator <>(vDALDATORBaseUserControl As DALDATORBaseUserControl, vType As Type) As Boolean
			' This operator is the negation of the = overload. If either operand is Nothing, =
			' returns False, so <> returns True.
			Return Not vDALDATORBaseUserControl = vType
		End Operator

		''' <summary>
		''' This overload follows the same Nothing rule as the Type overload: either side being
		''' Nothing gives False. A non-Nothing control is compared by DALDATORBaseClass's operator
		''' for Control.
		''' </summary>
		Public Shared Operator =(vDALDATORBaseUserControl As DALDATORBaseUserControl, vControl As Control) As Boolean
			If vDALDATORBaseUserControl Is Nothing OrElse vControl Is Nothing Then Return False
			Return vDALDATORBaseUserControl.BaseClass = vControl
		End Operator

		Public Shared Operator <>(vDALDATORBaseUserControl As DALDATORBaseUserControl, vControl As Control) As Boolean
			Return Not vDALDATORBaseUserControl = vControl
		End Operator
#End Region

#Region "Protected Sub"

		''' <summary>
		''' Each step has its own Try, so a failure while showing the splash screen still lets the
		''' base handler run. The base handler raises HandleDestroyed, which triggers the timer
		''' re-evaluation. Failures from either step are passed to BaseClass.SetError instead of
		''' being thrown.
		''' </summary>
		Protected Overrides Sub OnHandleDestroyed(ByVal e As System.EventArgs)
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

#Region "INTERFACE IErrorEvents"

		Public Event _EError(ByVal sender As Object, ByVal e As EventArgs.ErrorEventArgs) Implements INTERFACEs.IErrorEvents._EError

		''' <summary>
		''' This uses the same Invoke pattern as the timer event: a call from another thread is
		''' redone on the control's thread before _EError is raised. Derived controls may override
		''' it.
		''' </summary>
		Protected Overridable Sub OnError(ByVal e As EventArgs.ErrorEventArgs)
			If Basics.Invokable(Me) Then
				Invoke(New INTERFACEs.IErrorEvents.OnErrorDelegate(AddressOf OnError), e) : Exit Sub
			End If
			RaiseEvent _EError(Me, e)
		End Sub

		Private Sub IErrorEvents_OnError(ByVal e As EventArgs.ErrorEventArgs) Implements INTERFACEs.IErrorEvents.OnError
			OnError(e)
		End Sub

#End Region
#Region "INTERFACE IBaseSettingsEvent"

		Public Event _ESettingsLoaded(ByVal sender As Object, ByVal e As EventArgs.SettingsEventArgs) Implements INTERFACEs.IBaseSettingsEvent._ESettingsLoaded

		''' <summary>
		''' Settings events are raised directly on whatever thread calls them. Unlike the error and
		''' timer events, they are not marshalled with Invoke.
		''' </summary>
		Protected Overridable Sub OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs)
			RaiseEvent _ESettingsLoaded(Me, e)
		End Sub

		Private Sub IBaseSettingsEvent_OnSettingsLoaded(ByVal e As EventArgs.SettingsEventArgs) Implements INTERFACEs.IBaseSettingsEvent.OnSettingsLoaded
			OnSettingsLoaded(e)
		End Sub

		Public Event _ESettingsSaving(ByVal sender As Object, ByVal e As EventArgs.SettingsEventArgs) Implements INTERFACEs.IBaseSettingsEvent._ESettingsSaving

		Protected Overridable Sub OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs)
			RaiseEvent _ESettingsSaving(Me, e)
		End Sub

		Private Sub IBaseSettingsEvent_OnSettingsSaving(ByVal e As EventArgs.SettingsEventArgs) Implements INTERFACEs.IBaseSettingsEvent.OnSettingsSaving
			OnSettingsSaving(e)
		End Sub


#End Region
#Region "INTERFACE IBaseUIEvent"

		Public Event _EElementEventBegin(sender As Object, e As EventArgs.EventBeginEventArgs) Implements INTERFACEs.IBaseUIEvent._EElementEventBegin
		''' <summary>
		''' The sender passed in is forwarded as given, not replaced with Me, so handlers see the
		''' element that began the event. The end and generic element events below do the same.
		''' </summary>
		Protected Overridable Sub OnElementEventBegin(sender As Object, e As EventArgs.EventBeginEventArgs)
			RaiseEvent _EElementEventBegin(sender, e)
		End Sub
		Private Sub IBaseUIEvent_OnElementEventBegin(sender As Object, e As EventArgs.EventBeginEventArgs) Implements INTERFACEs.IBaseUIEvent.OnElementEventBegin
			OnElementEventBegin(sender, e)
		End Sub

		Public Event _EElementEventEnd(sender As Object, e As System.EventArgs) Implements INTERFACEs.IBaseUIEvent._EElementEventEnd
		Protected Overridable Sub OnElementEventEnd(sender As Object, e As System.EventArgs)
			RaiseEvent _EElementEventEnd(sender, e)
		End Sub
		Private Sub IBaseUIEvent_OnElementEventEnd(sender As Object, e As System.EventArgs) Implements INTERFACEs.IBaseUIEvent.OnElementEventEnd
			OnElementEventEnd(sender, e)
		End Sub

		Public Event _EElementEvent(sender As Object, e As Object) Implements INTERFACEs.IBaseUIEvent._EElementEvent
		Protected Overridable Sub OnElementEvent(sender As Object, e As Object)
			RaiseEvent _EElementEvent(sender, e)
		End Sub
		Private Sub IBaseUIEvent_OnElementEvent(sender As Object, e As Object) Implements INTERFACEs.IBaseUIEvent.OnElementEvent
			OnElementEvent(sender, e)
		End Sub

		Public Event _EGuiUpdating(ByVal sender As Object, ByVal e As EventArgs.GuiUpdatingEventArgs) Implements INTERFACEs.IBaseUIEvent._EGuiUpdating

		''' <summary>
		''' GuiUpdating uses Me as the sender and is raised on the calling thread without
		''' marshalling.
		''' </summary>
		Protected Overridable Sub OnGuiUpdating(ByVal e As EventArgs.GuiUpdatingEventArgs)
			RaiseEvent _EGuiUpdating(Me, e)
		End Sub

		Private Sub IBaseUIEvent_OnGuiUpdating(ByVal e As EventArgs.GuiUpdatingEventArgs) Implements INTERFACEs.IBaseUIEvent.OnGuiUpdating
			OnGuiUpdating(e)
		End Sub

#End Region
#Region "Functions"

#Region "Private Sub"

		Private Sub SetBaseClass(ByVal value As DALDATORBaseClass)

		End Sub

		''' <summary>
		''' This method is private and forwards to BaseUI; it is not an interface member of this
		''' class.
		''' </summary>
		Private Sub SetBaseClassEx(value As INTERFACEs.IBaseClassEx)
			Me.BaseUI.SetBaseClassEx(value)

		End Sub
#End Region

#Region "Implements"

		''' <summary>
		''' The field is typed DALDATORBaseUI, so a value of any other IBaseUI class fails when it
		''' is stored here.
		''' </summary>
		Private Sub SetBaseUI(ByVal value As INTERFACEs.IBaseUI) Implements INTERFACEs.IBaseUI.SetBaseUI
			Me._vBaseUI = value
		End Sub

		Private Sub SetBaseUserControl(ByVal value As INTERFACEs.IBaseUserControl) Implements INTERFACEs.IBaseUserControl.SetBaseUserControl

		End Sub

		''' <summary>
		''' The DirectCast requires BaseUI to be a DALDATORBaseUI. Me is passed along with the
		''' derived class and its delegate.
		''' </summary>
		Public Overridable Sub NewDaldatorControl(ByVal vDerivedClass As INTERFACEs.IBaseClassEx,
								 ByVal vSetDerivedClassDelegate As INTERFACEs.IDerivedClass.SetDerivedClassDelegate) Implements INTERFACEs.IBaseUserControl.NewDaldatorControl
			DirectCast(Me.BaseUI, DALDATORBaseUI).NewDaldatorUI(Me, vDerivedClass, vSetDerivedClassDelegate)

		End Sub

		Public Sub SetBaseType(ByVal value As Type) Implements INTERFACEs.IBaseUI.SetBaseType
			Me.BaseUI.SetBaseType(value)
		End Sub

		''' <summary>
		''' From here on, most members pass their arguments to BaseUI unchanged. Unlike the timer
		''' members at the top, they do not call CheckIfCritical first.
		''' </summary>
		Public Overridable Sub UpgradeBindingEvents() Implements INTERFACEs.IBaseUIFunction.UpgradeBindingEvents
			Me.BaseUI.UpgradeBindingEvents()

		End Sub

		Public Overridable Sub BindElements(ByVal vArray As System.Collections.Generic.IEnumerable(Of Object)) Implements INTERFACEs.IBaseUIFunction.BindElements
			Me.BaseUI.BindElements(vArray)

		End Sub

		Public Overridable Sub BindElements() Implements INTERFACEs.IBaseUIFunction.BindElements
			Me.BaseUI.BindElements()

		End Sub

		Public Overridable Sub ReleaseElements() Implements INTERFACEs.IBaseUIFunction.ReleaseElements
			Me.BaseUI.ReleaseElements()

		End Sub

		Public Overridable Sub SetElementsEventsEnabled(value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetElementsEventsEnabled
			Me.BaseUI.SetElementsEventsEnabled(value)

		End Sub

		Public Sub DisableElementsEvents() Implements INTERFACEs.IBaseUIFunction.DisableElementsEvents
			Me.BaseUI.DisableElementsEvents()
		End Sub
		Public Sub EnableElementsEvents() Implements INTERFACEs.IBaseUIFunction.EnableElementsEvents
			Me.BaseUI.EnableElementsEvents()
		End Sub

		Public Sub PerformEvent(vElement As Object, e As Object) Implements INTERFACEs.IBaseUIFunction.PerformEvent
			Me.BaseUI.PerformEvent(vElement, e)

		End Sub

		Public Overridable Sub UpdateGui() Implements INTERFACEs.IBaseUIFunction.UpdateGui
			Me.BaseUI.UpdateGui()

		End Sub

		''' <summary>
		''' The three UpdateGui overloads and the three BeginUpdateGui overloads differ only in
		''' whether a causer, and optionally event data, is passed to BaseUI.
		''' </summary>
		Public Overridable Sub UpdateGui(vCauser As Object, e As Object) Implements INTERFACEs.IBaseUIFunction.UpdateGui
			Me.BaseUI.UpdateGui(vCauser, e)

		End Sub

		Public Overridable Sub UpdateGui(vCauser As Object) Implements INTERFACEs.IBaseUIFunction.UpdateGui
			Me.BaseUI.UpdateGui(vCauser)

		End Sub

		Public Overridable Sub BeginUpdateGui() Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
			Me.BaseUI.BeginUpdateGui()

		End Sub

		Public Overridable Sub BeginUpdateGui(vCauser As Object, e As Object) Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
			Me.BaseUI.BeginUpdateGui(vCauser, e)

		End Sub

		Public Overridable Sub BeginUpdateGui(vCauser As Object) Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
			Me.BaseUI.BeginUpdateGui(vCauser)

		End Sub

		Public Overridable Sub SetGuiEnabled(value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetGuiEnabled
			Me.BaseUI.SetGuiEnabled(value)

		End Sub

		Public Overridable Sub IgnoreNextGuiUpdate() Implements INTERFACEs.IBaseUIFunction.IgnoreNextGuiUpdate
			Me.BaseUI.IgnoreNextGuiUpdate()

		End Sub

		''' <summary>
		''' Friend access limits direct calls to this assembly. Code elsewhere can still reach the
		''' method through the interface.
		''' </summary>
		Friend Overridable Sub SetGuiUpdateEnabled(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetGuiUpdateEnabled
			Me.BaseUI.SetGuiUpdateEnabled(value)
		End Sub
		Public Sub DisableGuiUpdate() Implements INTERFACEs.IBaseUIFunction.DisableGuiUpdate
			Me.BaseUI.DisableGuiUpdate()

		End Sub

		Public Sub EnableGuiUpdate() Implements INTERFACEs.IBaseUIFunction.EnableGuiUpdate
			Me.BaseUI.EnableGuiUpdate()
		End Sub


		''' <summary>
		''' The three error message box members forward to BaseClass, not BaseUI. BaseClass is
		''' itself read from BaseUI on each call.
		''' </summary>
		Public Sub SetErrorMessageBoxEnabled(value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetErrorMessageBoxEnabled
			BaseClass.SetErrorMessageBoxEnabled(value)
		End Sub

		Public Sub EnableErrorMessageBox() Implements INTERFACEs.IBaseUIFunction.EnableErrorMessageBox
			BaseClass.EnableErrorMessageBox()
		End Sub

		Public Sub DisableErrorMessageBox() Implements INTERFACEs.IBaseUIFunction.DisableErrorMessageBox
			BaseClass.DisableErrorMessageBox()
		End Sub

		Public Sub ShowWaitCursor(value As Cursor) Implements INTERFACEs.IBaseUIFunction.ShowWaitCursor
			Me.BaseUI.ShowWaitCursor(value)
		End Sub

		Public Sub ShowAppStarting(value As Boolean) Implements INTERFACEs.IBaseUIFunction.ShowAppStarting
			Me.BaseUI.ShowAppStarting(value)
		End Sub

		''' <summary>
		''' This property is not part of any interface here, so it is only visible through this
		''' class.
		''' </summary>
		Public ReadOnly Property GuiUpdateEnabed() As Boolean
			Get
				Return Me.BaseUI.GuiUpdateEnabed
			End Get
		End Property


		Public Overridable Sub CheckIfCritical() Implements INTERFACEs.IBaseUIFunction.CheckIfCritical
			Me.BaseUI.CheckIfCritical()

		End Sub

		''' <summary>
		''' GuiUpdateTimerEnabled calls this to decide whether to return False without querying
		''' BaseUI.
		''' </summary>
		Public Overridable Function IsCritical() As Boolean Implements INTERFACEs.IBaseUIFunction.IsCritical
			Return Me.BaseUI.IsCritical()
		End Function

#End Region

#Region "Properties"

		''' <summary>
		''' BaseClass is read from BaseUI on every access and is not cached in this control.
		''' </summary>
		Public Overridable ReadOnly Property BaseClass As DALDATORBaseClass Implements INTERFACEs.IBaseClass.BaseClass
			Get
				Return Me.BaseUI.BaseClass
			End Get
		End Property

		Protected Overridable ReadOnly Property BaseClassEx() As INTERFACEs.IBaseClassEx Implements INTERFACEs.IBaseClass.BaseClassEx
			Get
				Return Me.BaseUI.BaseClassEx
			End Get
		End Property

		Public Overridable ReadOnly Property IsError As Boolean Implements INTERFACEs.IBaseClass.IsError
			Get
				Return Me.BaseUI.IsError
			End Get
		End Property

		''' <summary>
		''' The value comes from BaseUI's disposal state. This property hides Control.IsDisposed, so
		''' code holding the control as a Control reads the base property instead.
		''' </summary>
		Public ReadOnly Property IsDisposed As Boolean Implements INTERFACEs.IBaseUserControl.IsDisposed, INTERFACEs.IBaseClass.IsDisposed
			Get
				Return Me.BaseUI.IsDisposed
			End Get
		End Property

		Protected Overridable ReadOnly Property IsDisposing As Boolean Implements INTERFACEs.IBaseClass.IsDisposing
			Get
				Return Me.BaseUI.IsDisposing
			End Get
		End Property

		Friend Overridable ReadOnly Property IsClosing As Boolean
			Get
				Return Me.BaseUI.IsClosing
			End Get
		End Property

		<ComponentModel.Browsable(True)>
		Public Overridable ReadOnly Property BaseType As Type Implements INTERFACEs.IBaseUI.BaseType
			Get
				Return Me.BaseUI.BaseType
			End Get
		End Property

		<ComponentModel.Browsable(True)>
		Public Overridable ReadOnly Property IsInstance As Boolean Implements INTERFACEs.IBaseUI.IsInstance
			Get
				Return Me.BaseUI.IsInstance
			End Get
		End Property

		<ComponentModel.Browsable(True)>
		Public Overridable ReadOnly Property IsInherited As Boolean Implements INTERFACEs.IBaseUI.IsInherited
			Get
				Return Me.BaseUI.IsInherited
			End Get
		End Property

		''' <summary>
		''' This is the field set in the constructor, typed only by its interface. Members that need
		''' DALDATORBaseUI-specific calls DirectCast it.
		''' </summary>
		Public ReadOnly Property BaseUI() As INTERFACEs.IBaseUI
			Get
				Return Me._vBaseUI
			End Get
		End Property

		''' <summary>
		''' The control itself fills the interface's BaseUserControl role.
		''' </summary>
		Public Overridable ReadOnly Property BaseUserControl() As INTERFACEs.IBaseUserControl Implements INTERFACEs.IBaseUserControl.BaseUserControl
			Get
				Return Me
			End Get
		End Property

		Public ReadOnly Property ElementsEventsEnabled() As Boolean Implements INTERFACEs.IBaseUIProperty.ElementsEventsEnabled
			Get
				Return Me.BaseUI.ElementsEventsEnabled
			End Get
		End Property

		Public ReadOnly Property GuiEnabled As Boolean
			Get
				Return Me.BaseUI.GuiEnabled
			End Get
		End Property

		''' <summary>
		''' Shadows means only code typed as this class or the interface goes through BaseUI. Code
		''' holding the control as a Control reads Control.Name, so the two values can differ.
		''' </summary>
		Public Shadows Property Name As String Implements INTERFACEs.IBaseUIProperty.Name
			Get
				Return Me.BaseUI.Name
			End Get
			Set(value As String)
				Me.BaseUI.Name = value
			End Set
		End Property

#End Region

#End Region
	End Class

End Namespace
