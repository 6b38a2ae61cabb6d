' Wraps a Windows Forms form or user control, held as IBaseUI, so that the change events of its
' child elements and its GUI refresh requests go through one shared pipeline. The constructor
' stores the wrapped UI and switches element events and GUI updates on. NewDaldatorUI later binds
' a DALDATORBaseClassEx, whose BaseClass supplies naming, error recording, disposal state and
' debug output. Element events and update requests are re-sent through the control's Invoke or
' BeginInvoke when Basics.InvokableBase says so, then forwarded to the same-named methods on the
' wrapped UI. Exceptions in these paths go to BaseClass.SetError instead of propagating, and most
' status properties read False or Nothing until a base class is bound.
Imports DALDATOR.Core.ENUMs
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.ExceptionEx

Imports DALDATOR.Core.Collections

Namespace Classes

    ''' <summary>
    ''' The ExpandableObjectConverter lets a property grid expand the instance, and the debugger
    ''' shows ToString, which builds its text in DoToString.
    ''' </summary>
    <System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter)), System.Diagnostics.DebuggerDisplayAttribute("{ToString}")> _
    Public Class DALDATORBaseUI
        Implements INTERFACEs.IBaseUI

        ''' <summary>
        ''' Private, but callers reach it through IBaseUI. BaseClassEx, BaseClass and the four
        ''' status properties all read the field set here.
        ''' </summary>
        Private Sub SetBaseClassEx(ByVal value As INTERFACEs.IBaseClassEx) Implements DALDATOR.Core.INTERFACEs.IBaseUI.SetBaseClassEx
            _vBaseClassEx = value
        End Sub
        Private Sub SetBaseClass(ByVal value As DALDATORBaseClass)
        End Sub
        ''' <summary>
        ''' Called from the constructor. BaseUI, BaseControl, the fallback in Name and all
        ''' forwarding to the wrapped UI use this reference.
        ''' </summary>
        Private Sub SetBaseUI(ByVal value As INTERFACEs.IBaseUI) Implements INTERFACEs.IBaseUI.SetBaseUI
            _vBaseNewGui = value
        End Sub

#Region " States "
        ''' <summary>
        ''' Acts only when no base class extension is bound, and then hands that Nothing value to
        ''' Basics.CheckIfNullOrEmpty. UpgradeBindingEvents runs it before it reads BaseClass.
        ''' </summary>
        Public Overridable Sub CheckIfCritical() Implements INTERFACEs.IBaseUIFunction.CheckIfCritical
            Dim vBaseClassEx As INTERFACEs.IBaseClassEx = Me.BaseClassEx
            If vBaseClassEx Is Nothing Then
                Basics.CheckIfNullOrEmpty(vBaseClassEx)
            End If
        End Sub
        ''' <summary>
        ''' True exactly while no base class extension is bound, which is the same condition
        ''' CheckIfCritical checks.
        ''' </summary>
        Public Overridable Function IsCritical() As Boolean Implements INTERFACEs.IBaseUIFunction.IsCritical
            Return (Me.BaseClassEx Is Nothing)
        End Function
#End Region

#Region " Properties "
        Friend ReadOnly Property BaseClassEx() As INTERFACEs.IBaseClassEx Implements DALDATOR.Core.INTERFACEs.IBaseUI.BaseClassEx
            Get
                Return _vBaseClassEx
            End Get
        End Property
        ''' <summary>
        ''' Returns the Base Class of the instance, if it is set.
        ''' </summary>
        ''' <value>Returns the instance, which has been set as BaseClass.</value>
        Friend Overridable ReadOnly Property BaseClass() As Classes.DALDATORBaseClass Implements DALDATOR.Core.INTERFACEs.IBaseUI.BaseClass
            Get
                ' Guarded so that a caller asking before NewDaldatorUI gets Nothing rather than a
                ' NullReferenceException.
                If (_vBaseClassEx Is Nothing) Then
                    Return Nothing
                Else
                    Return Me._vBaseClassEx.BaseClass
                End If
            End Get
        End Property
        Friend Overridable ReadOnly Property BaseUI() As INTERFACEs.IBaseUI
            Get
                Return _vBaseNewGui
            End Get
        End Property
        ''' <summary>
        ''' IsError, IsDisposed, IsDisposing and IsClosing all return False while no extension is
        ''' bound, so they can be polled safely from the constructor onward.
        ''' </summary>
        Friend Overridable ReadOnly Property IsError() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsError
            Get
                If (_vBaseClassEx Is Nothing) Then
                    Return False
                Else
                    Return Me._vBaseClassEx.IsError
                End If
            End Get
        End Property
        Friend Overridable ReadOnly Property IsDisposed() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposed
            Get
                If (_vBaseClassEx Is Nothing) Then
                    Return False
                Else
                    Return Me._vBaseClassEx.IsDisposed
                End If
            End Get
        End Property
        Friend Overridable ReadOnly Property IsDisposing() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsDisposing
            Get
                If (_vBaseClassEx Is Nothing) Then
                    Return False
                Else
                    Return Me.BaseClassEx.IsDisposing
                End If
            End Get
        End Property
        Friend Overridable ReadOnly Property IsClosing() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.IsClosing
            Get
                If (_vBaseClassEx Is Nothing) Then
                    Return False
                Else
                    ' Unlike the three properties above, which ask the extension itself, this one
                    ' reads its value from the extension's BaseClass.
                    Return Me.BaseClass.IsClosing
                End If
            End Get
        End Property



#End Region


        ''' <summary>
        ''' Raised as the last step of the constructor and handled in this class by
        ''' DALDATORBaseUI__New, which creates the GUI update timer.
        ''' </summary>
        Private Event _New(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' The order matters. First the UI reference is stored, then element events and GUI updates
        ''' are enabled, and raising _New last creates the timer, which is Nothing until then. With
        ''' the debug switch on, the EnableGuiUpdate call logs through the Debug.WriteLine branch,
        ''' because no base class is bound yet.
        ''' </summary>
        Friend Sub New(ByVal vNewBaseUI As INTERFACEs.IBaseUI)
            Me.SetBaseUI(vNewBaseUI)
            Me.EnableElementsEvents()
            Me.EnableGuiUpdate()
            RaiseEvent _New(Me, System.EventArgs.Empty)
        End Sub

#Region " Private Fields "

        ''' <summary>
        ''' Nothing until BindBaseClassWithUI runs. Every status property treats Nothing as not
        ''' bound.
        ''' </summary>
        Private WithEvents _vBaseClassEx As DALDATORBaseClassEx
        ''' <summary>
        ''' The wrapped form or user control. BaseControl hands the same object out as a Control.
        ''' </summary>
        Private _vBaseNewGui As INTERFACEs.IBaseUI
        ''' <summary>Der Baseforms</summary>
        Private _vBaseUIControl As System.Windows.Forms.Control
        ''' <summary>The BaseClass is the class that owns the main logic/code of the instance and contains all information regarding itself like Error, Disposing and so on.</summary>
        Private _vBaseClass As INTERFACEs.IBaseClass
        ''' <summary>
        ''' Changed only through SetGuiEnabled, which requests a GUI update on each real change.
        ''' </summary>
        Private _vGuiEnabled As Boolean
        ''' <summary>
        ''' Set by IgnoreNextGuiUpdate. OnGuiUpdatingMethod clears it when it drops the next
        ''' request. While it is set, GuiUpdateEnabed reads False.
        ''' </summary>
        Private _vIgnoreNextGuiUpdate As Boolean
        ''' <summary>
        ''' The gate Element__EVENT checks first. The constructor sets it to True.
        ''' </summary>
        Private _vElementsEventsEnabled As Boolean
        ''' <summary>
        ''' Read together with _vIgnoreNextGuiUpdate in GuiUpdateEnabed. The constructor sets it to
        ''' True.
        ''' </summary>
        Private _vGuiUpdateEnabed As Boolean
        ''' <summary>Prevents from running same process from within the process.</summary>
        ''' <remarks></remarks>
        Private _vIsClosing As Boolean

#End Region

#Region " Friend Methods "

        ''' <summary>
        ''' Determins the Name of the <see cref="Me.BaseType"/>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsInstance() As Boolean Implements INTERFACEs.IBaseUI.IsInstance
            Get
                ' Compares only the simple type names, so two types with the same Name in
                ' different namespaces count as a match. It throws when SetBaseType has not been
                ' called.
                If Me.BaseType Is Nothing Then Throw New ExNullParamException("BaseType")
                Return Me.BaseUI.GetType().Name = Me.BaseType.Name
            End Get
        End Property
        ''' <summary>
        ''' Determins the Inheriting of the <see cref="Me.BaseType"/>
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property IsInherited() As Boolean Implements INTERFACEs.IBaseUI.IsInherited
            Get
                ' The exact negation of IsInstance. A wrapped type named MainForm against a
                ' BaseType named MainForm gives False; against a BaseType named BaseForm it gives
                ' True.
                If Me.BaseType Is Nothing Then Throw New ExNullParamException("BaseType")
                Return Me.BaseUI.GetType().Name <> Me.BaseType.Name
            End Get
        End Property


        ''' <summary>
        ''' The first call binds the base class and applies the start values. Any later call keeps
        ''' the existing binding, ignores all three arguments and only refreshes the derived class
        ''' events.
        ''' </summary>
        Friend Overridable Sub NewDaldatorUI(ByVal vNewUI As INTERFACEs.IBaseClassEx, ByVal vDerivedClass As INTERFACEs.IBaseClassEx, ByVal vSetDerivedClassDelegate As INTERFACEs.IDerivedClass.SetDerivedClassDelegate)
            If Me.BaseClassEx Is Nothing Then
                Me.BindBaseClassWithUI(vNewUI, vDerivedClass, vSetDerivedClassDelegate)
                Me.InitGuiStartValues()
            Else
                Me.UpgradeBindingEvents()
            End If
        End Sub
        ''' <summary>
        ''' Binding has three steps: store the extension, pass it to the optional delegate, then
        ''' give its BaseClass the new UI object.
        ''' </summary>
        Private Sub BindBaseClassWithUI(ByVal vNewUI As INTERFACEs.IBaseClassEx, ByVal vDerivedClass As INTERFACEs.IBaseClassEx, ByVal vSetDerivedClassDelegate As INTERFACEs.IDerivedClass.SetDerivedClassDelegate)
            If (vDerivedClass Is Nothing) Then
                ' Without a derived class, a default DALDATORBaseClassEx is built around the new
                ' UI.
                vDerivedClass = New DALDATORBaseClassEx(vNewUI)
            End If
            ' Must come before the delegate and SetDerivedClass, because BaseClass is read through
            ' this field. The interface value goes into a field typed DALDATORBaseClassEx, so any
            ' other implementation throws InvalidCastException.
            Me.SetBaseClassEx(vDerivedClass)
            ' The delegate is optional. With Nothing, the extension is still bound, but no caller
            ' is notified.
            If vSetDerivedClassDelegate IsNot Nothing Then
                vSetDerivedClassDelegate(vDerivedClass)
            End If
            ' The UI object vNewUI, not the extension, is registered as the derived class.
            Me.BaseClass.SetDerivedClass(vNewUI)
        End Sub

        ''' <summary>
        ''' NewDaldatorUI reaches this on every call after the first. It can also be called directly
        ''' through the interface.
        ''' </summary>
        Friend Overridable Sub UpgradeBindingEvents() Implements INTERFACEs.IBaseUIFunction.UpgradeBindingEvents
            Me.CheckIfCritical()
            Me.BaseClass.UpgradeDerivedClassEvents()
        End Sub

#End Region


#Region " Properties and Methods "

        ''' <summary>
        ''' Converts the IBaseUI reference to Control implicitly, so the wrapped object must derive
        ''' from Control or this getter throws InvalidCastException.
        ''' </summary>
        Friend ReadOnly Property BaseControl() As System.Windows.Forms.Control
            Get
                Return Me.BaseUI
            End Get
        End Property


#Region " Writeline "

        ''' <summary>
        ''' 
        ''' </summary>
        ''' <param name="vOldName"></param>
        ''' <param name="vNewName"></param>
        ''' <remarks></remarks>
        Friend Sub WriteLineOnNameChanged(ByVal vOldName As String, ByVal vNewName As String)
            ' A Nothing or empty old name prints as null. For example, a rename from "" to "Main"
            ' logs (old=null, new=Main).
            If Not Debug.Enabled_BaseUI Then Return
            Debug.WriteLine(Me, String.Format("Name Of DerivedControl changed = (old={0}, new={1})", IIf(System.String.IsNullOrEmpty(vOldName), "null", vOldName), vNewName))
        End Sub
        Friend Sub WriteLineOnGuiUpdating(ByVal e As EventArgs.GuiUpdatingEventArgs) 'OK
            If Not Debug.Enabled_BaseUI Then Return

            ' Timer-driven updates need a second switch, because at the default 100 ms interval
            ' they arrive about ten times a second. They are written through WriteLineSampling,
            ' not WriteLine.
            If e.Causer = "GuiUpdateTimer" Then
                If Not Debug.Enabled_BaseUI_GuiUpdateTimer Then Return
            End If
            ' The causer text "GuiUpdateTimer" is the value the Tick handler passes, and it is
            ' what routes a request into this branch.
            If e.Causer = "GuiUpdateTimer" Then
                Me.BaseClass.WriteLineSampling(String.Format("GuiUpdating(""{0}"")", e.Causer.ToString), Me.GetType.Name)
            ElseIf (String.IsNullOrEmpty(e.Causer)) Then
                Me.WriteLine("GuiUpdating(UnknownCauser)")
            Else
                Me.WriteLine(String.Format("GuiUpdating(""{0}"")", e.Causer.ToString))
            End If
        End Sub
        Friend Sub WriteLineOnGuiUpdateEnabledChanged()
            If Not Debug.Enabled_BaseUI Then Return
            ' WriteLine needs a bound base class. Before binding, as during construction, the
            ' message goes straight to Debug.WriteLine.
            If Me.BaseClass Is Nothing Then
                Debug.WriteLine(Me, "GuiUpdateEnabled =" & Me.GuiUpdateEnabed)
            Else
                Me.WriteLine("GuiUpdateEnabled =" & Me.GuiUpdateEnabed)
            End If
        End Sub
        Friend Sub WriteLineOnGuiUpdateTimerEnabledChanged()
            If Not Basics.IsDebugModeRunning Then
                If Not Debug.Enabled_BaseUI Then Return
            End If
            ' Reached from OnGuiUpdateTimerEnabledChanged after the event has been raised.
            Me.WriteLine("******** GuiUpdateTimerEnabled =" & Me.GuiUpdateTimerEnabled & " ********")
        End Sub

        Friend Sub WriteLineOnDoBindElementsBegin() 'OK
            If Not Debug.Enabled_BaseUI Then Return
            Me.WriteLine("§§§§§§§§§§§§§§§§ Binding Begin")
        End Sub
        Friend Sub WriteLineOnDoBindElementsEnd() 'OK
            If Not Debug.Enabled_BaseUI Then Return
            Me.WriteLine("§§§§§§§§§§§§§§§§ Binding End")
        End Sub
        ''' <summary>
        ''' Writes only when HandleItemOnEvent recognised the item type and set vOnEventName. The
        ''' line goes to the sender's base class, not to this instance's base class, and Name on
        ''' sender and item is late-bound.
        ''' </summary>
        Friend Sub WriteLineOnHandleItemOnEvent(ByVal sender As Object, ByVal vItem As Object, ByVal vEventHandler As EventHandler, ByVal vHandlingType As String, ByVal senderBaseClass As DALDATORBaseClass, ByVal senderBase As INTERFACEs.IBaseClass, ByVal vOnEventName As String) 'OK
            If Not Debug.Enabled_BaseUI Then Return
            If Not String.IsNullOrEmpty(vOnEventName) Then senderBaseClass.WriteLine(Helper.Strings.DebugHandlingMethodStringBuilder(vHandlingType, vItem.Name, vOnEventName, sender.Name, vEventHandler.Method.Name))
        End Sub
        Friend Sub WriteLineOnElementEventBegin(ByVal sender As Object) 'OK
            If Not Debug.Enabled_BaseUI Then Return
            ' The {0} slot receives Nothing and formats as empty text. A sender named btnOk
            ' therefore gives "__EElementEventBegin(btnOk)"; the two methods below use the same
            ' pattern.
            Me.WriteLine(System.String.Format("{0}__EElementEventBegin({1})", Nothing, sender.Name))
        End Sub
        Friend Sub WriteLineOnElementEvent(ByVal sender As Object) 'OK
            If Not Debug.Enabled_BaseUI Then Return
            Me.WriteLine(System.String.Format("{0}__EElementEvent({1})", Nothing, sender.Name))
        End Sub
        Friend Sub WriteLineOnElementEventEnd(ByVal sender As Object) 'OK
            If Not Debug.Enabled_BaseUI Then Return
            Me.WriteLine(System.String.Format("{0}__EElementEventEnd({1})", Nothing, sender.Name))
        End Sub


        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over this method. With the switch on, a base
        ''' class must be bound, because the text is passed to BaseClass.WriteLine.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Friend Sub WriteLine(ByVal vText As String) 'OK
            If Not Debug.Enabled_BaseUI Then Return

            Me.BaseClass.WriteLine(vText)
        End Sub

#End Region


#Region " Bind Elements "

        'Elements
        ''' <summary>
        ''' Bindet alle <paramref name="vArray">Controls Elemente</paramref> in das <see cref="Interfaces.EEvents.OnEvent">OnEvent_VB</see>-Event, so dass beim auslösen des Events die Eventmethode aufgerufen wird.
        ''' </summary>
        ''' <param name="vArray">List(Of Object) Instanz, deren Elemente gebunden werden sollen.</param>
        ''' <remarks></remarks>
        Friend Overridable Sub BindElements(ByVal vArray As IEnumerable(Of Object)) Implements INTERFACEs.IBaseUIFunction.BindElements 'OK
            ' Passes this instance as sender, so HandleItemOnEvent looks up the base class of this
            ' object through Basics.GetBaseClass.
            Me.DoBindElements(Me, vArray, AddressOf Me.Element__EVENT)
        End Sub
        Friend Overridable Sub BindElements() Implements INTERFACEs.IBaseUIFunction.BindElements 'OK
            ' Binds only the direct children in the base control's Controls. Nested controls are
            ' not included, and neither are ToolStrip items, which sit in a ToolStrip's Items
            ' rather than in Controls.
            Me.DoBindElements(Me, Me.BaseControl.Controls.Cast(Of Object)(), AddressOf Me.Element__EVENT)
        End Sub
        Public Overridable Sub ReleaseElements() Implements INTERFACEs.IBaseUIFunction.ReleaseElements
            Throw New ExNullParamException("ReleaseElements")
        End Sub

        ''' <summary>
        ''' Only the flag changes. Handlers stay attached, and Element__EVENT returns at once while
        ''' the flag is False.
        ''' </summary>
        Friend Overridable Sub SetElementsEventsEnabled(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetElementsEventsEnabled
            If (Me._vElementsEventsEnabled = value) Then Exit Sub
            Me._vElementsEventsEnabled = value
        End Sub
        Public Sub DisableElementsEvents() Implements INTERFACEs.IBaseUIFunction.DisableElementsEvents
            Me.SetElementsEventsEnabled(False)
        End Sub
        Public Sub EnableElementsEvents() Implements INTERFACEs.IBaseUIFunction.EnableElementsEvents
            Me.SetElementsEventsEnabled(True)
        End Sub
        ''' <summary>
        ''' Provides the ability to manual invoke the Element_OnEvent without generating an event on the vElement to call the eventhandler.
        ''' </summary>
        ''' <param name="vElement"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub PerformEvent(ByVal vElement As Object, ByVal e As Object) Implements INTERFACEs.IBaseUIFunction.PerformEvent
            Element__EVENT(vElement, e)
        End Sub


        Public ReadOnly Property ElementsEventsEnabled() As Boolean Implements INTERFACEs.IBaseUIProperty.ElementsEventsEnabled
            Get
                Return _vElementsEventsEnabled
            End Get
        End Property

        ''' <summary>
        ''' The steps are the Begin hook, which may cancel, then the event hook, then the End hook
        ''' in Finally. End runs after success and after an exception, but not after a cancel.
        ''' Exceptions are recorded with SetError(ex, False) when a base class is bound; with none
        ''' bound they are dropped.
        ''' </summary>
        Friend Sub Element__EVENT(ByVal sender As Object, ByVal e As Object)
            If Not Me._vElementsEventsEnabled Then Exit Sub

            Dim vEventBeginEventArgs As New EventArgs.EventBeginEventArgs
            Try
                Me.OnElementEventBegin(sender, vEventBeginEventArgs)
                If vEventBeginEventArgs.Cancel Then Exit Sub
                Me.OnElementEvent(sender, e)
            Catch ex As Exception
                If Basics.IsNotNullOrEmpty(Me.BaseClass) Then Me.BaseClass.SetError(ex, False)
            Finally
                ' Exit Sub on a cancel still passes through this Finally, so Cancel is checked
                ' again here to keep the End hook from running.
                If vEventBeginEventArgs Is Nothing OrElse vEventBeginEventArgs.Cancel = False Then
                    Try
                        Me.OnElementEventEnd(sender, e)
                    Catch ex As Exception
                        If Basics.IsNotNullOrEmpty(Me.BaseClass) Then Me.BaseClass.SetError(ex, False)
                    End Try
                End If
            End Try
        End Sub

        Public Event _EElementEventBegin(ByVal sender As Object, ByVal e As EventArgs.EventBeginEventArgs) Implements INTERFACEs.IBaseUIEvent._EElementEventBegin
        ''' <summary>
        ''' When marshalling is needed, the call is re-sent through the sender's late-bound Invoke
        ''' to this same method, which then takes the Else branch on the owning thread. Invoke waits
        ''' for that call, so a Cancel set by the wrapped UI is visible to Element__EVENT
        ''' afterwards.
        ''' </summary>
        Protected Overridable Sub OnElementEventBegin(ByVal sender As Object, ByVal e As EventArgs.EventBeginEventArgs) Implements INTERFACEs.IBaseUIEvent.OnElementEventBegin
            If Basics.InvokableBase(sender) Then
                sender.Invoke(New INTERFACEs.IBaseUIEvent.OnElementEventBeginDelegate(AddressOf Me.OnElementEventBegin), New Object() {sender, e})
            Else
                Me.WriteLineOnElementEventBegin(sender)
                Me.BaseUI.OnElementEventBegin(sender, e)
            End If
        End Sub
        Public Event _EElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIEvent._EElementEventEnd
        ''' <summary>
        ''' Marshals in the same way as OnElementEventBegin, then logs and forwards to the wrapped
        ''' UI.
        ''' </summary>
        Protected Overridable Sub OnElementEventEnd(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIEvent.OnElementEventEnd
            If Basics.InvokableBase(sender) Then
                sender.Invoke(New INTERFACEs.IBaseUIEvent.OnElementEventEndDelegate(AddressOf Me.OnElementEventEnd), New Object() {sender, e})
            Else
                Me.WriteLineOnElementEventEnd(sender)
                Me.BaseUI.OnElementEventEnd(sender, e)
            End If
        End Sub
        Public Event _EElementEvent(ByVal sender As Object, ByVal e As Object) Implements INTERFACEs.IBaseUIEvent._EElementEvent
        ''' <summary>
        ''' Marshals in the same way as OnElementEventBegin. The event arguments are passed through
        ''' as the original Object.
        ''' </summary>
        Protected Overridable Sub OnElementEvent(ByVal sender As Object, ByVal e As Object) Implements INTERFACEs.IBaseUIEvent.OnElementEvent
            If Basics.InvokableBase(sender) Then
                sender.Invoke(New INTERFACEs.IBaseUIEvent.OnElementEventDelegate(AddressOf Me.OnElementEvent), New Object() {sender, e})
            Else
                Me.WriteLineOnElementEvent(sender)
                Me.BaseUI.OnElementEvent(sender, e)
            End If
        End Sub

#End Region

#End Region

#Region " Gui "

        ''' <summary>
        ''' Only a real change triggers UpdateGui. Setting the current value again does nothing.
        ''' </summary>
        Friend Overridable Sub SetGuiEnabled(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetGuiEnabled
            If (Me._vGuiEnabled = value) Then Exit Sub
            Me._vGuiEnabled = value
            Me.UpdateGui()
        End Sub
        ''' <summary>
        ''' Ignoriert das nächste Mal das GuiUpdate. 
        ''' </summary>
        ''' <remarks>Wird auf False gesetzt sobald das GuiUpdating ignoriert wurde.</remarks>
        Friend Overridable Sub IgnoreNextGuiUpdate() Implements INTERFACEs.IBaseUIFunction.IgnoreNextGuiUpdate
            ' GuiUpdateEnabed also reads False while this flag is pending. The next request
            ' through OnGuiUpdatingMethod clears it.
            Me._vIgnoreNextGuiUpdate = True
        End Sub
        ''' <summary>
        ''' The UpdateGui overloads ask for a synchronous update through Invoke, and the
        ''' BeginUpdateGui overloads ask for one through BeginInvoke. All of them go through
        ''' OnGuiUpdatingMethod, and a missing causer or argument is passed on as Nothing.
        ''' </summary>
        Friend Overridable Sub UpdateGui() Implements INTERFACEs.IBaseUIFunction.UpdateGui
            OnGuiUpdatingMethod(Nothing, Nothing, False)
        End Sub
        Friend Overridable Sub UpdateGui(ByVal vCauser As Object, ByVal e As Object) Implements INTERFACEs.IBaseUIFunction.UpdateGui
            OnGuiUpdatingMethod(vCauser, e, False)
        End Sub
        Friend Overridable Sub UpdateGui(ByVal vCauser As Object) Implements INTERFACEs.IBaseUIFunction.UpdateGui
            OnGuiUpdatingMethod(vCauser, Nothing, False)
        End Sub
        Friend Overridable Sub BeginUpdateGui() Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
            OnGuiUpdatingMethod(Nothing, Nothing, True)
        End Sub
        Friend Overridable Sub BeginUpdateGui(ByVal vCauser As Object, ByVal e As Object) Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
            OnGuiUpdatingMethod(vCauser, e, True)
        End Sub
        Friend Overridable Sub BeginUpdateGui(ByVal vCauser As Object) Implements INTERFACEs.IBaseUIFunction.BeginUpdateGui
            OnGuiUpdatingMethod(vCauser, Nothing, True)
        End Sub
        ''' <summary>
        ''' Logs only on a real change. The constructor's EnableGuiUpdate is the first change, from
        ''' the field's default of False.
        ''' </summary>
        Friend Overridable Sub SetGuiUpdateEnabled(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetGuiUpdateEnabled
            If (Me._vGuiUpdateEnabed = value) Then Exit Sub
            Me._vGuiUpdateEnabed = value
            Me.WriteLineOnGuiUpdateEnabledChanged()
        End Sub
        Public Sub DisableGuiUpdate() Implements INTERFACEs.IBaseUIFunction.DisableGuiUpdate
            Me.SetGuiUpdateEnabled(False)
        End Sub
        Public Sub EnableGuiUpdate() Implements INTERFACEs.IBaseUIFunction.EnableGuiUpdate
            Me.SetGuiUpdateEnabled(True)
        End Sub
        ''' <summary>
        ''' This method and the two below forward to the base class, so an extension must be bound
        ''' before they are called.
        ''' </summary>
        Public Sub SetErrorMessageBoxEnabled(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.SetErrorMessageBoxEnabled 'OK
            Me.BaseClass.SetErrorMessageBoxEnabled(value)
        End Sub
        Public Sub EnableErrorMessageBox() Implements INTERFACEs.IBaseUIFunction.EnableErrorMessageBox 'OK
            Me.BaseClass.EnableErrorMessageBox()
        End Sub
        Public Sub DisableErrorMessageBox() Implements INTERFACEs.IBaseUIFunction.DisableErrorMessageBox 'OK
            Me.BaseClass.DisableErrorMessageBox()
        End Sub
        Public Sub ShowWaitCursor(ByVal value As System.Windows.Forms.Cursor) Implements INTERFACEs.IBaseUIFunction.ShowWaitCursor 'OK
            ' The control shows the given cursor. Any cursor other than Default disables the
            ' control, and Default enables it again.
            Me.BaseControl.Cursor = value
            Me.BaseControl.Enabled = (value = System.Windows.Forms.Cursors.Default)
            ' DoEvents processes the pending window messages, so the new cursor and enabled state
            ' show before the method returns.
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' False restores the default system cursor and True sets AppStarting; cAppStarting is
        ''' simply True, so the ElseIf covers the only other value. This works through
        ''' Basics.SetSystemCursor, unlike ShowWaitCursor, which sets the control's own cursor.
        ''' </summary>
        Public Sub ShowAppStarting(ByVal value As Boolean) Implements INTERFACEs.IBaseUIFunction.ShowAppStarting 'OK
            Dim cAppStarting As Boolean = True

            If value = False Then
                Basics.SetSystemCursor(System.Windows.Forms.Cursors.Default)
            ElseIf value = cAppStarting Then
                Basics.SetSystemCursor(System.Windows.Forms.Cursors.AppStarting)
            End If
        End Sub

        Public ReadOnly Property GuiUpdateEnabed() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiUpdateEnabed
            Get
                ' For example, enabled with an ignore pending reads False. After a request
                ' consumes the ignore, it reads True again.
                Return (Me._vGuiUpdateEnabed AndAlso Not Me._vIgnoreNextGuiUpdate)
            End Get
        End Property
        Friend Overridable ReadOnly Property GuiEnabled() As Boolean Implements DALDATOR.Core.INTERFACEs.IBaseUI.GuiEnabled
            Get
                Return Me._vGuiEnabled
            End Get
        End Property

        Public Event _EGuiUpdating(ByVal sender As Object, ByVal e As EventArgs.GuiUpdatingEventArgs) Implements INTERFACEs.IBaseUIEvent._EGuiUpdating
        ''' <summary>
        ''' On a thread that needs marshalling, it re-enters itself through Invoke or BeginInvoke,
        ''' chosen by e.Async. On the owning thread it logs, then either posts the wrapped UI's
        ''' OnGuiUpdating or calls it directly. Only the direct call checks IsDisposed and
        ''' IsDisposing first.
        ''' </summary>
        Protected Overridable Sub OnGuiUpdating(ByVal e As EventArgs.GuiUpdatingEventArgs) Implements INTERFACEs.IBaseUIEvent.OnGuiUpdating
            Dim vBaseControl As System.Windows.Forms.Control = Me.BaseControl

            If Basics.InvokableBase(vBaseControl) Then
                If e.Async Then
                    vBaseControl.BeginInvoke(New INTERFACEs.IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf Me.OnGuiUpdating), New Object() {e})
                Else
                    vBaseControl.Invoke(New INTERFACEs.IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf Me.OnGuiUpdating), New Object() {e})
                End If
            Else
                Me.WriteLineOnGuiUpdating(e)
                If e.Async Then
                    ' Even on the owning thread, an async request is posted, so it runs after the
                    ' current message is handled rather than inside the caller.
                    vBaseControl.BeginInvoke(New INTERFACEs.IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf Me.BaseUI.OnGuiUpdating), New Object() {e})
                Else
                    If Me.IsDisposed Then Exit Sub
                    If Me.IsDisposing Then Exit Sub
                    Me.BaseUI.OnGuiUpdating(e)
                End If
            End If
        End Sub

#Region " GuiUpdateTimer "

#Region " Methods and Properties "

        ''' <summary>
        ''' A Windows Forms timer raises Tick on the UI thread that owns the message loop, so ticks
        ''' need no marshalling of their own.
        ''' </summary>
        WithEvents _vTimer_GuiUpdate As Windows.Forms.Timer
        ''' <summary>
        ''' The requested state. It is kept apart from the timer's actual Enabled, which stays False
        ''' while the control cannot show updates.
        ''' </summary>
        Private _vGuiUpdateTimerEnabled As Boolean
        ''' <summary>
        ''' Runs synchronously when the constructor raises _New, so the timer exists before the
        ''' constructor returns.
        ''' </summary>
        Private Sub DALDATORBaseUI__New(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._New
            Me._vTimer_GuiUpdate = New System.Windows.Forms.Timer
        End Sub

        ''' <summary>
        ''' Re-applies a pending request with the timer's current interval. The timer then starts
        ''' once the control has a handle, is visible and enabled, or stops when it no longer has
        ''' all of these. When nothing was requested, it does nothing.
        ''' </summary>
        Friend Sub EvaluateGuiUpdateTimerEnabled()
            If Me._vGuiUpdateTimerEnabled Then
                Me.SetGuiUpdateTimerEnabled(Me._vGuiUpdateTimerEnabled, Me._vTimer_GuiUpdate.Interval)
            End If
        End Sub
        ''' <summary>
        ''' Records the request and then runs the timer only if the control can show updates. For
        ''' example, EnableGuiUpdateTimer(250) on a hidden form stores True and an Interval of 250
        ''' but leaves the timer off, and a later EvaluateGuiUpdateTimerEnabled after the form is
        ''' shown starts it. Disabling resets Interval to 100, and an Interval below 1 is rejected
        ''' by the timer.
        ''' </summary>
        Public Overridable Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100) Implements INTERFACEs.IBaseUIFunction.SetGuiUpdateTimerEnabled 'OK
            If Me._vGuiUpdateTimerEnabled <> vEnabled Then Me._vGuiUpdateTimerEnabled = vEnabled
            Dim vControl As System.Windows.Forms.Control = Me.BaseControl
            Dim vConditionsGuiUpdatePossible As Boolean = (vControl.IsHandleCreated AndAlso vControl.Visible AndAlso vControl.Enabled AndAlso Not vControl.IsDisposed)
            vEnabled = (vEnabled AndAlso vConditionsGuiUpdatePossible)
            Me._vTimer_GuiUpdate.Interval = vInterval
            ' The changed event fires only when the timer's actual state flips, not when only the
            ' request changes.
            If (vEnabled <> Me._vTimer_GuiUpdate.Enabled) Then
                Me._vTimer_GuiUpdate.Enabled = vEnabled
                Me.OnGuiUpdateTimerEnabledChanged(System.EventArgs.Empty)
            End If
        End Sub

        Public Overridable Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100) Implements INTERFACEs.IBaseUIFunction.EnableGuiUpdateTimer
            Me.SetGuiUpdateTimerEnabled(True, vInterval)
        End Sub
        Public Overridable Sub DisableGuiUpdateTimer() Implements INTERFACEs.IBaseUIFunction.DisableGuiUpdateTimer
            Me.SetGuiUpdateTimerEnabled(False)
        End Sub

        ''' <summary>
        ''' Updated den Gui im Interval.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub _vTimer_GuiUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _vTimer_GuiUpdate.Tick
            ' The causer must stay "GuiUpdateTimer", because WriteLineOnGuiUpdating compares
            ' against that text. A failure stops the timer directly, so the stored request stays
            ' True and no changed event is raised.
            Try
                Me.UpdateGui("GuiUpdateTimer")
            Catch ex As Exception
                Me._vTimer_GuiUpdate.Enabled = False
                Me.BaseClass.SetError(ex, False)
            End Try
        End Sub

        ''' <summary>
        ''' Reports whether the timer really runs, which can be False while a request is pending.
        ''' </summary>
        Public Overridable ReadOnly Property GuiUpdateTimerEnabled() As Boolean Implements INTERFACEs.IBaseUIFunction.GuiUpdateTimerEnabled
            Get
                Return Me._vTimer_GuiUpdate.Enabled
            End Get
        End Property
        Public Event _EGuiUpdateTimerEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIFunction._EGuiUpdateTimerEnabledChanged
        ''' <summary>
        ''' Subscribers are notified before the log line is written.
        ''' </summary>
        Protected Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs) Implements INTERFACEs.IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
            RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
            Me.WriteLineOnGuiUpdateTimerEnabledChanged()
        End Sub

#End Region

#End Region

#End Region


#Region " UI "

#Region " Base "

#Region " Simple Properties "

        ''' <summary>
        ''' With a bound extension, the name is the base class's ClassName. Without one, it is the
        ''' control's Name, or, when that is empty, the message text of a new ExNullParamException,
        ''' which is returned as a string and not thrown.
        ''' </summary>
        Public Property Name() As String Implements INTERFACEs.IBaseUIProperty.Name 'OK
            Get
                Dim vClassEx As IBaseClassEx = Me.BaseClassEx
                Dim vControl As System.Windows.Forms.Control = Me.BaseControl

                If vClassEx IsNot Nothing Then
                    Return vClassEx.BaseClass.ClassName
                Else
                    If String.IsNullOrEmpty(vControl.Name) Then Return New ExNullParamException(String.Format("UI.Name")).Message
                    Return vControl.Name
                End If
            End Get
            Set(ByVal value As String)
                ' The comparison ignores case, so renaming Main to MAIN does nothing. Otherwise
                ' the base class name is set first, then the control's name, then a log line
                ' records the control's old name.
                If value IsNot Nothing AndAlso Me.Name IsNot Nothing AndAlso value.ToLower = Me.Name.ToLower Then Exit Property

                Dim vClassEx As IBaseClassEx = Me.BaseClassEx
                Dim vControl As System.Windows.Forms.Control = Me.BaseControl

                ' The cast assumes the bound base class is a DALDATORErrorClass, and throws
                ' InvalidCastException otherwise.
                If vClassEx IsNot Nothing Then DirectCast(vClassEx.BaseClass, DALDATORErrorClass).SetClassName(value)

                Dim vOldName As String = vControl.Name
                vControl.Name = value
                Me.WriteLineOnNameChanged(vOldName, value)
            End Set
        End Property
        Private _vBaseType As System.Type
        ''' <summary>
        ''' Must be set before IsInstance or IsInherited is read, because both throw while it is
        ''' Nothing.
        ''' </summary>
        Public Overridable Sub SetBaseType(ByVal value As System.Type) Implements INTERFACEs.IBaseUI.SetBaseType
            _vBaseType = value
        End Sub
        Public Overridable ReadOnly Property BaseType As System.Type Implements INTERFACEs.IBaseUI.BaseType
            Get
                Return Me._vBaseType
            End Get
        End Property

#End Region

#Region " Init to Form Properties "
        ''' <summary>
        ''' Runs right after binding and needs BaseClass. In debug mode the control's background
        ''' changes to a marker colour, and a base form is set to start centred on screen.
        ''' </summary>
        Friend Sub InitGuiStartValues()
            With Me.BaseClass
                If Basics.IsDebugModeRunning Then .ToControl.BackColor = System.Drawing.Color.GreenYellow
                If .IsBaseForm Then .ToForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            End With
        End Sub
#End Region

#End Region

#Region " New Lib "

        ''' <summary>
        ''' The single gate for every update request. A request while updates are disabled or
        ''' ignored is dropped and clears the ignore flag, so one IgnoreNextGuiUpdate drops exactly
        ''' one request. A request made while updates are disabled also clears a pending ignore.
        ''' </summary>
        Friend Sub OnGuiUpdatingMethod(ByVal vCauser As Object, ByVal e As Object, ByVal vAsync As Boolean)

            Try
                If Not Me.GuiUpdateEnabed Then
                    Me._vIgnoreNextGuiUpdate = False
                    Exit Sub
                End If
                ' Updates on the control's thread run one at a time per instance. An update sent
                ' to the UI thread from another thread is passed on without holding this lock.
                If Basics.InvokableBase(Me.BaseControl) Then
                    Me.OnGuiUpdating(New EventArgs.GuiUpdatingEventArgs(vCauser, e, vAsync))
                Else
                    SyncLock Me
                        Me.OnGuiUpdating(New EventArgs.GuiUpdatingEventArgs(vCauser, e, vAsync))
                    End SyncLock
                End If
            Catch ex As Exception
                Me.DisableGuiUpdateTimer()
                Me.BaseClass.SetError(ex, False)
            End Try
        End Sub

#End Region

#End Region


        ''' <summary>
        ''' All handlers are removed before any are added, so binding the same items twice still
        ''' leaves each with one pair of handlers. A delegate made with AddressOf on the same method
        ''' and target compares equal, so the removal finds it. Nothing or an empty sequence returns
        ''' without logging.
        ''' </summary>
        Public Sub DoBindElements(ByVal sender As Object, ByVal vArray As IEnumerable(Of Object), ByVal vEventHandler As EventHandler)
            If vArray Is Nothing Then Exit Sub
            If vArray.Count = 0 Then Exit Sub

            Me.WriteLineOnDoBindElementsBegin()
            For Each vControl In vArray
                Me.RemoveHandlerItemOnEvent(sender, vControl, vEventHandler)
            Next vControl
            For Each vControl In vArray
                Me.AddHandlerItemOnEvent(sender, vControl, vEventHandler)
            Next vControl
            Me.WriteLineOnDoBindElementsEnd()
        End Sub
        ''' <summary>
        ''' Add EventHandler.
        ''' </summary>
        ''' <param name="sender">Item, whose HandlingMethod is called by using the Item vItem.</param>
        ''' <param name="vItem">Item, whose Property vEVENT is called by Item sender.</param>
        ''' <param name="vEventHandler">Method, which is called by using Item vItem.</param>
        ''' <remarks></remarks> 'OK
        Public Sub AddHandlerItemOnEvent(ByVal sender As Object, ByVal vItem As Object, ByVal vEventHandler As EventHandler)
            Me.HandleItemOnEvent(sender, vItem, vEventHandler, "AddHandler")
        End Sub
        ''' <summary>
        ''' Remove EventHandler.
        ''' </summary>
        ''' <param name="sender">Item, whose HandlingMethod is called by using the Item vItem.</param>
        ''' <param name="vItem">Item, whose Property vEVENT is called by Item sender.</param>
        ''' <param name="vEventHandler">Method, which is called by using Item vItem.</param>
        ''' <remarks></remarks> 'OK
        Public Sub RemoveHandlerItemOnEvent(ByVal sender As Object, ByVal vItem As Object, ByVal vEventHandler As EventHandler)
            Me.HandleItemOnEvent(sender, vItem, vEventHandler, "RemoveHandler")
        End Sub
        ''' <summary>
        ''' Knows a fixed set of Windows Forms types and one change event for each. Menu items, tool
        ''' buttons and buttons use Click; text boxes use TextChanged; combo boxes and tabs use
        ''' SelectedIndexChanged; check and radio buttons use CheckedChanged; track bars use
        ''' ValueChanged. Other types get no handlers and no log line, and vHandlingType must be
        ''' exactly "AddHandler" or "RemoveHandler".
        ''' </summary>
        Public Sub HandleItemOnEvent(ByVal sender As Object, ByVal vItem As Object, ByVal vEventHandler As EventHandler, ByVal vHandlingType As String)
            If sender Is Nothing Then Exit Sub

            Dim vBaseClass As DALDATORBaseClass = Nothing
            ' The cast assumes the sender's base class is a DALDATORBaseClass. Any other
            ' IBaseClass throws InvalidCastException here.
            Dim vIBaseClass As IBaseClass = Basics.GetBaseClass(sender)
            If vIBaseClass IsNot Nothing Then vBaseClass = DirectCast(vIBaseClass, DALDATORBaseClass)

            ' Name is read late-bound, so an item without a Name member throws
            ' MissingMemberException.
            Dim vItemName As String = vItem.Name
            Dim vEvent As String = Nothing

            ' ToolStrip items derive from Component rather than Control, so they need their own
            ' branch, which is tested first.
            If TypeOf vItem Is Windows.Forms.ToolStripItem Then
                If TypeOf vItem Is Windows.Forms.ToolStripMenuItem Then
                    vEvent = "Click"
                    If vHandlingType = "AddHandler" Then
                        ' Handlers run in the order they were added, so the shared
                        ' ApplicationEx.Element_OnEVENT runs before the given handler on every
                        ' item.
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripMenuItem).Click, AddressOf ApplicationEx.Element_OnEVENT
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripMenuItem).Click, vEventHandler
                    ElseIf vHandlingType = "RemoveHandler" Then
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripMenuItem).Click, AddressOf ApplicationEx.Element_OnEVENT
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripMenuItem).Click, vEventHandler
                    End If
                ElseIf TypeOf vItem Is Windows.Forms.ToolStripButton Then
                    vEvent = "Click"
                    If vHandlingType = "AddHandler" Then
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripButton).Click, AddressOf ApplicationEx.Element_OnEVENT
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripButton).Click, vEventHandler
                    ElseIf vHandlingType = "RemoveHandler" Then
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripButton).Click, AddressOf ApplicationEx.Element_OnEVENT
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripButton).Click, vEventHandler
                    End If
                ElseIf TypeOf vItem Is Windows.Forms.ToolStripTextBox Then
                    vEvent = "TextChanged"
                    If vHandlingType = "AddHandler" Then
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripTextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripTextBox).TextChanged, vEventHandler
                    ElseIf vHandlingType = "RemoveHandler" Then
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripTextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripTextBox).TextChanged, vEventHandler
                    End If
                ElseIf TypeOf vItem Is Windows.Forms.ToolStripComboBox Then
                    vEvent = "SelectedIndexChanged"
                    If vHandlingType = "AddHandler" Then
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                        AddHandler DirectCast(vItem, Windows.Forms.ToolStripComboBox).SelectedIndexChanged, vEventHandler
                    ElseIf vHandlingType = "RemoveHandler" Then
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                        RemoveHandler DirectCast(vItem, Windows.Forms.ToolStripComboBox).SelectedIndexChanged, vEventHandler
                    End If
                End If
            ElseIf TypeOf vItem Is Windows.Forms.Button Then
                vEvent = "Click"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.Button).Click, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.Button).Click, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.Button).Click, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.Button).Click, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.TextBox Then
                vEvent = "TextChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.TextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.TextBox).TextChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.TextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.TextBox).TextChanged, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.ComboBox Then
                vEvent = "SelectedIndexChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.ComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.ComboBox).SelectedIndexChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.ComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.ComboBox).SelectedIndexChanged, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.CheckBox Then
                ' CheckBox and RadioButton derive from ButtonBase, not Button, so the Button
                ' branch above does not catch them.
                vEvent = "CheckedChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.CheckBox).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.CheckBox).CheckedChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.CheckBox).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.CheckBox).CheckedChanged, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.RadioButton Then
                vEvent = "CheckedChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.RadioButton).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.RadioButton).CheckedChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.RadioButton).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.RadioButton).CheckedChanged, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.TrackBar Then
                vEvent = "ValueChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.TrackBar).ValueChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.TrackBar).ValueChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.TrackBar).ValueChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.TrackBar).ValueChanged, vEventHandler
                End If
            ElseIf TypeOf vItem Is Windows.Forms.TabControl Then
                vEvent = "SelectedIndexChanged"
                If vHandlingType = "AddHandler" Then
                    AddHandler DirectCast(vItem, Windows.Forms.TabControl).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                    AddHandler DirectCast(vItem, Windows.Forms.TabControl).SelectedIndexChanged, vEventHandler
                ElseIf vHandlingType = "RemoveHandler" Then
                    RemoveHandler DirectCast(vItem, Windows.Forms.TabControl).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
                    RemoveHandler DirectCast(vItem, Windows.Forms.TabControl).SelectedIndexChanged, vEventHandler
                End If
            End If
            Me.WriteLineOnHandleItemOnEvent(sender, vItem, vEventHandler, vHandlingType, vBaseClass, vIBaseClass, vEvent)
        End Sub

        ''' <summary>
        ''' Only a wrapped object implementing IBaseForm or IBaseUserControl supplies a base class
        ''' and a type prefix, and the interface test is followed by a cast to the concrete class.
        ''' In every other case, or while that base class is Nothing, the text is "{name; BaseClass
        ''' being created...}", with null for an empty name.
        ''' </summary>
        Friend Overridable Function DoToString() As String
            Dim vbaseclass As IBaseClass = Nothing
            Dim vbased As Object = Me.BaseUI
            Dim vType As Type = vbased.GetType
            Dim vString As String = Nothing
            Dim vName As String = Nothing

            If TypeOf vbased Is INTERFACEs.IBaseForm Then
                vbaseclass = DirectCast(vbased, DALDATORBaseForm).BaseClass
                vString = "DALDATORBaseForm"
                vName = DirectCast(vbased, DALDATORBaseForm).Name
            ElseIf TypeOf vbased Is INTERFACEs.IBaseUserControl Then
                vbaseclass = DirectCast(vbased, Classes.DALDATORBaseUserControl).BaseClass
                vString = "DALDATORBaseUserControl"
                vName = DirectCast(vbased, Classes.DALDATORBaseUserControl).Name
            End If

            If vbaseclass Is Nothing Then
                If String.IsNullOrEmpty(vName) Then vName = "null" Else vName = vName
                Dim vMsg As String = String.Format("{0}; {1}", vName, "BaseClass being created...")
                Return "{" & vMsg & "}"
            Else
                ' Example with the switch on: "DALDATORBaseForm " followed by the base class's own
                ' text.
                If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
                    Return vString & " " & vbaseclass.ToString
                Else
                    Return vbaseclass.ToString
                End If
            End If
        End Function

        Public Overrides Function ToString() As String
            Return DoToString()
        End Function
        ''' <summary>
        ''' Lets an instance be used wherever a DALDATORBaseClass is expected. It gives Nothing
        ''' while no extension is bound.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal vDALDATORBaseUI As DALDATORBaseUI) As DALDATORBaseClass
            Return vDALDATORBaseUI.BaseClass
        End Operator
        ''' <summary>
        ''' Gives the same object as BaseControl, so the same requirement applies: the wrapped UI
        ''' must derive from Control.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal vDALDATORBaseUI As DALDATORBaseUI) As System.Windows.Forms.Control
            Return vDALDATORBaseUI.BaseControl
        End Operator

    End Class

End Namespace
