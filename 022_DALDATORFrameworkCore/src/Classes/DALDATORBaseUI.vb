' Couples a Windows Forms control, the IBaseUI passed to the constructor, to a DALDATORBaseClassEx
' and routes GUI refreshes, child element events and debug logging between them. Update requests
' enter through UpdateGui, BeginUpdateGui or the GUI update timer. They pass the GuiUpdateEnabed
' gate in OnGuiUpdatingMethod, are marshalled to the control's thread and end in
' BaseUI.OnGuiUpdating. DoBindElements and HandleItemOnEvent wire child element events to
' Element__EVENT, which runs a cancellable Begin step, the event itself and an End step, each
' forwarded to BaseUI. State such as BaseClass, IsDisposed or IsError reads through _vBaseClassEx,
' so it gives Nothing or False until NewDaldatorUI has bound one.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

  ''' <summary>
  ''' The expandable converter lets a property grid unfold an instance, and the debugger display
  ''' calls ToString, which goes through DoToString.
  ''' </summary>
  <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter)), Global.System.Diagnostics.DebuggerDisplay("{ToString}")>
  Public Class DALDATORBaseUI
    Implements IBaseUI

#Region " GuiUpdateTimer "
    ''' <summary>
    ''' Created in the _New handler, not at declaration, so this field is Nothing until the
    ''' constructor raises _New and no timer member may be used before then.
    ''' </summary>
    Private WithEvents _vTimer_GuiUpdate As System.Windows.Forms.Timer

    ''' <summary>
    ''' Runs synchronously when the constructor raises _New, after the base UI, element events and
    ''' GUI updates have been set.
    ''' </summary>
    Private Sub DALDATORBaseUI__New(sender As Object, e As System.EventArgs) Handles Me._New
      _vTimer_GuiUpdate = New System.Windows.Forms.Timer
    End Sub

    ''' <summary>
    ''' Remembers the last requested timer state, which can differ from _vTimer_GuiUpdate.Enabled
    ''' when the control was not ready to run the timer at request time.
    ''' </summary>
    Private _vGuiUpdateTimerEnabled As Boolean
    ''' <summary>
    ''' Reapplies a pending True request with the current interval, so a timer refused earlier
    ''' starts once the control is ready. For example, a request for 250 ms while the control is
    ''' hidden leaves the timer off, and calling this after the control is shown enables it at 250
    ''' ms. A remembered False does nothing here.
    ''' </summary>
    Friend Sub EvaluateGuiUpdateTimerEnabled()
      If _vGuiUpdateTimerEnabled Then
        SetGuiUpdateTimerEnabled(_vGuiUpdateTimerEnabled, _vTimer_GuiUpdate.Interval)
      End If
    End Sub

    '''<summary>Tries to SetGuiUpdateTimerEnabled(vEnabled, vInterval)</summary>
    Public Overridable Sub SetGuiUpdateTimerEnabled(ByVal vEnabled As Boolean, Optional ByVal vInterval As Integer = 100) Implements IBaseUIFunction.SetGuiUpdateTimerEnabled
      ' Stores the request before the readiness check below, so EvaluateGuiUpdateTimerEnabled can
      ' retry a True request later.
      If _vGuiUpdateTimerEnabled <> vEnabled Then
        _vGuiUpdateTimerEnabled = vEnabled
      End If

      With BaseControl
        ' The timer runs only on a control whose handle exists and that is visible, enabled and
        ' not disposed. A False request is always honoured, and a True one becomes False when any
        ' of these conditions fails.
        Dim vCanEnable As Boolean = .IsHandleCreated AndAlso .Visible AndAlso .Enabled AndAlso Not .IsDisposed
        vEnabled = If(vEnabled = False, False, vCanEnable)
      End With

      ' The interval is set on every call, so DisableGuiUpdateTimer, which passes the default,
      ' resets it to 100 ms.
      _vTimer_GuiUpdate.Interval = vInterval
      ' The changed event is raised only when the actual timer state flips, not on every request.
      If vEnabled <> _vTimer_GuiUpdate.Enabled Then
        _vTimer_GuiUpdate.Enabled = vEnabled
        OnGuiUpdateTimerEnabledChanged(System.EventArgs.Empty)
      End If
    End Sub
    Public Overridable Sub EnableGuiUpdateTimer(Optional ByVal vInterval As Integer = 100) Implements IBaseUIFunction.EnableGuiUpdateTimer
      SetGuiUpdateTimerEnabled(True, vInterval)
    End Sub
    Public Overridable Sub DisableGuiUpdateTimer() Implements IBaseUIFunction.DisableGuiUpdateTimer
      SetGuiUpdateTimerEnabled(False)
    End Sub


    Private Sub _vTimer_GuiUpdate_Tick(sender As Object, e As System.EventArgs) Handles _vTimer_GuiUpdate.Tick
      Try
        ' Each tick requests a synchronous update with the causer "GuiUpdateTimer", which
        ' WriteLineOnGuiUpdating recognises for its sampled log.
        UpdateGui("GuiUpdateTimer")
      Catch ex As Exception
        ' Stops the timer directly instead of through SetGuiUpdateTimerEnabled, so no changed
        ' event is raised and _vGuiUpdateTimerEnabled keeps its value; a later
        ' EvaluateGuiUpdateTimerEnabled can start the timer again.
        _vTimer_GuiUpdate.Enabled = False
        BaseClass.SetError(ex, False)
      End Try
    End Sub

    '''<summary>Gets a value indicating whether the control-timer tick.</summary>
    Public Overridable ReadOnly Property GuiUpdateTimerEnabled As Boolean Implements IBaseUIFunction.GuiUpdateTimerEnabled
      Get
        ' Reports the running timer, not the remembered request.
        Return _vTimer_GuiUpdate.Enabled
      End Get
    End Property
    Public Event _EGuiUpdateTimerEnabledChanged(sender As Object, e As System.EventArgs) Implements IBaseUIFunction._EGuiUpdateTimerEnabledChanged
    Protected Sub OnGuiUpdateTimerEnabledChanged(ByVal e As System.EventArgs) Implements IBaseUIFunction.OnGuiUpdateTimerEnabledChanged
      RaiseEvent _EGuiUpdateTimerEnabledChanged(Me, e)
      WriteLineOnGuiUpdateTimerEnabledChanged()
    End Sub

#End Region

#Region " Debug Methods "

    Friend Sub WriteLineOnNameChanged(ByVal vOldName As String, ByVal vNewName As String)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If

      ' An empty or missing old name is logged as null, e.g. (old=null, new=MainForm).
      Dim vText As String = String.Format("Name Of DerivedControl changed = (old={0}, new={1})", IIf(String.IsNullOrEmpty(vOldName), "null", vOldName), vNewName)
      Debug.WriteLine(Me, vText)
    End Sub

    Friend Sub WriteLineOnGuiUpdating(e As DALDATOR.Framework.Core.EventArgs.GuiUpdatingEventArgs)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If

      ' Timer-driven updates repeat every interval, so they need the extra
      ' Enabled_BaseUI_GuiUpdateTimer flag as well.
      If e.Causer = "GuiUpdateTimer" Then
        If Not Debug.Enabled_BaseUI_GuiUpdateTimer Then
          Exit Sub
        End If

      End If

      ' Timer updates go to BaseClass.WriteLineSampling keyed by the runtime type name instead of
      ' the plain WriteLine. Other causers are logged by name, or as UnknownCauser when the causer
      ' is empty.
      If e.Causer = "GuiUpdateTimer" Then
        BaseClass.WriteLineSampling(String.Format("GuiUpdating(""{0}"")", e.Causer.ToString), Me.GetType.Name)
      Else
        If String.IsNullOrEmpty(e.Causer) Then
          WriteLine("GuiUpdating(UnknownCauser)")
        Else
          WriteLine(String.Format("GuiUpdating(""{0}"")", e.Causer.ToString))
        End If
      End If
    End Sub

    Friend Sub WriteLineOnGuiUpdateEnabledChanged()
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      ' BaseClass is still Nothing when the constructor calls EnableGuiUpdate, before
      ' NewDaldatorUI binds a base class, so that first change is written through Debug.WriteLine
      ' with this instance instead.
      If BaseClass Is Nothing Then
        Debug.WriteLine(Me, "GuiUpdateEnabled =" & GuiUpdateEnabed)
      Else
        WriteLine("GuiUpdateEnabled =" & GuiUpdateEnabed)
      End If
    End Sub

    Friend Sub WriteLineOnGuiUpdateTimerEnabledChanged()
      ' While Basics.IsDebugModeRunning is True the Enabled_BaseUI check is skipped here; the text
      ' still passes WriteLine, which applies that same check.
      If Not Basics.IsDebugModeRunning Then
        If Not Debug.Enabled_BaseUI Then
          Exit Sub
        End If
      End If
      WriteLine("******** GuiUpdateTimerEnabled =" & GuiUpdateTimerEnabled & " ********")
    End Sub


    Friend Sub WriteLineOnDoBindElementsBegin()
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      WriteLine("§§§§§§§§§§§§§§§§ Binding Begin")
    End Sub
    Friend Sub WriteLineOnDoBindElementsEnd()
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      WriteLine("§§§§§§§§§§§§§§§§ Binding End")
    End Sub

    Friend Sub WriteLineOnHandleItemOnEvent(sender As Object, vItem As Object, vEventHandler As System.EventHandler, vHandlingType As String, senderBaseClass As DALDATORBaseClass, senderBase As IBaseClass, vOnEventName As String)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      ' vOnEventName stays Nothing when HandleItemOnEvent met an item type it does not wire, so
      ' only wired items are logged.
      If String.IsNullOrEmpty(vOnEventName) Then
        Exit Sub
      End If
      Dim isDisposed As Boolean = If(senderBase Is Nothing, False, senderBase.IsDisposed)

      ' Name is read by late binding on both vItem and sender.
      Dim vName As String = vItem.Name

      senderBaseClass.WriteLine(Helper.Strings.DebugHandlingMethodStringBuilder(vHandlingType, vName, vOnEventName, sender.Name, vEventHandler.Method.Name))
    End Sub

    Friend Sub WriteLineOnElementEventBegin(sender As Object)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      ' {0} receives Nothing, so the text begins with the underscores, e.g.
      ' __EElementEventBegin(btnOk); the two methods below format the same way.
      Dim vText As String = String.Format("{0}__EElementEventBegin({1})", Nothing, sender.Name)
      WriteLine(vText)
    End Sub
    Friend Sub WriteLineOnElementEvent(sender As Object)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      Dim vText As String = String.Format("{0}__EElementEvent({1})", Nothing, sender.Name)
      WriteLine(vText)
    End Sub
    Friend Sub WriteLineOnElementEventEnd(sender As Object)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      Dim vText As String = String.Format("{0}__EElementEventEnd({1})", Nothing, sender.Name)
      WriteLine(vText)
    End Sub


    ''' <summary>
    ''' Marked DebuggerNonUserCode so the debugger steps over it. Most of the logging above ends
    ''' here and goes on to BaseClass.WriteLine.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode>
    Friend Sub WriteLine(vText As String)
      If Not Debug.Enabled_BaseUI Then
        Exit Sub
      End If
      BaseClass.WriteLine(vText)
    End Sub

#End Region

    ''' <summary>
    ''' The first call binds a base class and applies the start values. Any later call, made when
    ''' BaseClassEx is already set, only refreshes the event bindings of the existing base class.
    ''' </summary>
    Friend Overridable Sub NewDaldatorUI(vNewUI As IBaseClassEx, vDerivedClass As IBaseClassEx, vSetDerivedClassDelegate As IDerivedClass.SetDerivedClassDelegate)
      If BaseClassEx Is Nothing Then
        BindBaseClassWithUI(vNewUI, vDerivedClass, vSetDerivedClassDelegate)
        InitGuiStartValues()
      Else
        UpgradeBindingEvents()
      End If
    End Sub
    Private Sub BindBaseClassWithUI(vNewUI As IBaseClassEx, vDerivedClass As IBaseClassEx, vSetDerivedClassDelegate As IDerivedClass.SetDerivedClassDelegate)

      ' Without a supplied derived class, a new DALDATORBaseClassEx is built for the new UI.
      If vDerivedClass Is Nothing Then
        vDerivedClass = New DALDATORBaseClassEx(vNewUI)
      End If
      ' Must come first, because BaseClass reads through _vBaseClassEx and SetDerivedClass below
      ' would otherwise meet Nothing. The IBaseClassEx is stored in a DALDATORBaseClassEx field,
      ' so an object of another implementing class causes an InvalidCastException.
      SetBaseClassEx(vDerivedClass)
      ' Set the reference to the Derived (UI-)Class
      If vSetDerivedClassDelegate IsNot Nothing Then
        ' Lets the caller keep the same base-class object in its own field before the base class
        ' is pointed back at the UI.
        vSetDerivedClassDelegate(vDerivedClass)
      End If
      BaseClass.SetDerivedClass(vNewUI)

    End Sub
    Friend Overridable Sub UpgradeBindingEvents() Implements IBaseUIFunction.UpgradeBindingEvents
      ' Checks that a base class is bound before BaseClass is dereferenced on the next line.
      CheckIfCritical()
      BaseClass.UpgradeDerivedClassEvents()
    End Sub

    ''' <summary>
    ''' Returns BaseUI as a Control by implicit conversion, so every member using this relies on the
    ''' IBaseUI given to the constructor being a Control.
    ''' </summary>
    Friend ReadOnly Property BaseControl As System.Windows.Forms.Control
      Get
        Return BaseUI
      End Get
    End Property

    Private _vGuiEnabled As Boolean
    Friend Overridable Sub SetGuiEnabled(ByVal value As Boolean) Implements IBaseUIFunction.SetGuiEnabled
      ' Only a real change triggers a refresh, so repeated calls with the same value do nothing.
      If _vGuiEnabled = value Then Exit Sub
      _vGuiEnabled = value
      UpdateGui()
    End Sub


    ''' <summary>
    ''' One-shot flag. While it is set, GuiUpdateEnabed reports False, and OnGuiUpdatingMethod
    ''' clears it when it drops a request.
    ''' </summary>
    Private _vIgnoreNextGuiUpdate As Boolean
    Friend Overridable Sub IgnoreNextGuiUpdate() Implements IBaseUIFunction.IgnoreNextGuiUpdate
      _vIgnoreNextGuiUpdate = True
    End Sub
    ''' <summary>
    ''' The three UpdateGui overloads request a synchronous refresh and the three BeginUpdateGui
    ''' overloads an asynchronous one; all six hand the causer, argument and mode to
    ''' OnGuiUpdatingMethod.
    ''' </summary>
    Friend Overridable Sub UpdateGui() Implements IBaseUIFunction.UpdateGui
      OnGuiUpdatingMethod(Nothing, Nothing, False)
    End Sub
    Friend Overridable Sub UpdateGui(ByVal vCauser As Object, e As Object) Implements IBaseUIFunction.UpdateGui
      OnGuiUpdatingMethod(vCauser, e, False)
    End Sub
    Friend Overridable Sub UpdateGui(ByVal vCauser As Object) Implements IBaseUIFunction.UpdateGui
      OnGuiUpdatingMethod(vCauser, Nothing, False)
    End Sub
    Friend Overridable Sub BeginUpdateGui() Implements IBaseUIFunction.BeginUpdateGui
      OnGuiUpdatingMethod(Nothing, Nothing, True)
    End Sub
    Friend Overridable Sub BeginUpdateGui(ByVal vCauser As Object, e As Object) Implements IBaseUIFunction.BeginUpdateGui
      OnGuiUpdatingMethod(vCauser, e, True)
    End Sub
    Friend Overridable Sub BeginUpdateGui(ByVal vCauser As Object) Implements IBaseUIFunction.BeginUpdateGui
      OnGuiUpdatingMethod(vCauser, Nothing, True)
    End Sub


    ''' <summary>
    ''' Starts False and is set True by the constructor through EnableGuiUpdate.
    ''' </summary>
    Private _vGuiUpdateEnabed As Boolean
    Friend Overridable Sub SetGuiUpdateEnabled(value As Boolean) Implements IBaseUIFunction.SetGuiUpdateEnabled
      If _vGuiUpdateEnabed = value Then Exit Sub
      _vGuiUpdateEnabed = value
      WriteLineOnGuiUpdateEnabledChanged()
    End Sub
    Public Sub DisableGuiUpdate() Implements IBaseUIFunction.DisableGuiUpdate
      SetGuiUpdateEnabled(False)
    End Sub
    Public Sub EnableGuiUpdate() Implements IBaseUIFunction.EnableGuiUpdate
      SetGuiUpdateEnabled(True)
    End Sub

    Public Sub SetErrorMessageBoxEnabled(value As Boolean) Implements IBaseUIFunction.SetErrorMessageBoxEnabled
      BaseClass.SetErrorMessageBoxEnabled(value)
    End Sub
    Public Sub EnableErrorMessageBox() Implements IBaseUIFunction.EnableErrorMessageBox
      BaseClass.EnableErrorMessageBox()
    End Sub
    Public Sub DisableErrorMessageBox() Implements IBaseUIFunction.DisableErrorMessageBox
      BaseClass.DisableErrorMessageBox()
    End Sub
    Public Sub ShowWaitCursor(value As System.Windows.Forms.Cursor) Implements IBaseUIFunction.ShowWaitCursor
      ' A non-default cursor disables the control and Default re-enables it, so Cursors.WaitCursor
      ' gives Enabled False. DoEvents lets the change paint before the caller continues. While the
      ' control is disabled, SetGuiUpdateTimerEnabled also refuses to start the timer.
      BaseControl.Cursor = value
      BaseControl.Enabled = value = System.Windows.Forms.Cursors.Default
      System.Windows.Forms.Application.DoEvents()
    End Sub
    Public Sub ShowAppStarting(value As Boolean) Implements IBaseUIFunction.ShowAppStarting
      Select Case value
        Case True
          ' Changes the system-wide cursor through Basics.SetSystemCursor, not only this control's
          ' cursor.
          Basics.SetSystemCursor(System.Windows.Forms.Cursors.AppStarting)
        Case Else
          Basics.SetSystemCursor(System.Windows.Forms.Cursors.Default)
      End Select
    End Sub

    Public ReadOnly Property GuiUpdateEnabed As Boolean
      Get
        ' Worked case: with updates enabled and IgnoreNextGuiUpdate called, this returns False.
        ' The next request clears the flag and is dropped, and the request after it runs.
        Return _vGuiUpdateEnabed AndAlso Not _vIgnoreNextGuiUpdate
      End Get
    End Property
    Friend Overridable ReadOnly Property GuiEnabled As Boolean
      Get
        Return _vGuiEnabled
      End Get
    End Property


    ''' <summary>
    ''' Refreshes all elements in the GUI. This method shall be overriden.
    ''' </summary>
    ''' <param name="e">A GuiUpdatingEventArgs System.EventArgs that contains the event data.</param>
    ''' <remarks>Called by DerivedFunctions(like UpdateGui([VALUE]) or by GuiUpdateTimers.</remarks>
    Public Event _EGuiUpdating(ByVal sender As Object, ByVal e As DALDATOR.Framework.Core.EventArgs.GuiUpdatingEventArgs) Implements IBaseUIEvent._EGuiUpdating
    Protected Overridable Sub OnGuiUpdating(ByVal e As DALDATOR.Framework.Core.EventArgs.GuiUpdatingEventArgs) Implements IBaseUIEvent.OnGuiUpdating
      Dim vControl As System.Windows.Forms.Control = BaseControl
      ' When Basics.InvokableBase reports that the control needs marshalling, this method
      ' re-enters itself on the control's thread. Invoke waits for it and BeginInvoke returns at
      ' once; on that thread the call takes the Else branch.
      If Basics.InvokableBase(vControl) Then
        If e.Async Then
          vControl.BeginInvoke(New IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf OnGuiUpdating), New Object() {e})
        Else
          vControl.Invoke(New IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf OnGuiUpdating), New Object() {e})
        End If
      Else
        ' UI-Thread on Invoke was created
        WriteLineOnGuiUpdating(e)
        ' An async request is posted again, now directly to BaseUI.OnGuiUpdating, so it runs after
        ' the current message. A cross-thread async request is therefore queued twice before the
        ' update runs.
        If e.Async Then
          vControl.BeginInvoke(New IBaseUIEvent.OnGuiUpdatingDelegate(AddressOf BaseUI.OnGuiUpdating), New Object() {e})
        Else
          ' The synchronous path skips the update once the bound base class is disposed or
          ' disposing; both properties report False while no base class is bound.
          If IsDisposed Then Exit Sub
          If IsDisposing Then Exit Sub

          BaseUI.OnGuiUpdating(e)
        End If
      End If
    End Sub

    ''' <summary>
    ''' WithEvents field holding the bound base class; BaseClass, IsError, IsDisposed, IsDisposing
    ''' and IsClosing all read through it.
    ''' </summary>
    Private WithEvents _vBaseClassEx As DALDATORBaseClassEx
    Friend Sub SetBaseClassEx(ByVal value As IBaseClassEx)
      _vBaseClassEx = value
    End Sub
    Friend Sub SetBaseClass(ByVal value As DALDATORBaseClass)
    End Sub
    Private _vBaseNewGui As IBaseUI
    Friend Sub SetBaseUI(value As IBaseUI) Implements IBaseUI.SetBaseUI
      _vBaseNewGui = value
    End Sub


    ''' <summary>
    ''' Passes a missing BaseClassEx to Basics.CheckIfNullOrEmpty; when one is bound it does
    ''' nothing.
    ''' </summary>
    Public Overridable Sub CheckIfCritical() Implements IBaseUIFunction.CheckIfCritical
      Dim B As IBaseClassEx = BaseClassEx
      If B Is Nothing Then
        Basics.CheckIfNullOrEmpty(B)
      End If
    End Sub
    Public Overridable Function IsCritical() As Boolean Implements IBaseUIFunction.IsCritical
      ' True until NewDaldatorUI has bound a base class.
      Return BaseClassEx Is Nothing
    End Function

    Friend ReadOnly Property BaseClassEx As IBaseClassEx
      Get
        Return _vBaseClassEx
      End Get
    End Property
    Friend Overridable ReadOnly Property BaseClass As DALDATORBaseClass
      Get
        Return If(_vBaseClassEx Is Nothing, Nothing, _vBaseClassEx.BaseClass)
      End Get
    End Property
    Friend Overridable ReadOnly Property BaseUI As IBaseUI
      Get
        Return _vBaseNewGui
      End Get
    End Property
    Friend Overridable ReadOnly Property IsError As Boolean
      Get
        Return If(_vBaseClassEx Is Nothing, False, _vBaseClassEx.IsError)
      End Get
    End Property
    Friend Overridable ReadOnly Property IsDisposed As Boolean
      Get
        Return If(_vBaseClassEx Is Nothing, False, _vBaseClassEx.IsDisposed)
      End Get
    End Property
    Friend Overridable ReadOnly Property IsDisposing As Boolean
      Get
        Return If(_vBaseClassEx Is Nothing, False, BaseClassEx.IsDisposing)
      End Get
    End Property
    Friend Overridable ReadOnly Property IsClosing As Boolean
      Get
        Return If(_vBaseClassEx Is Nothing, False, BaseClass.IsClosing)
      End Get
    End Property
    Private _vBaseType As Type
    Public Overridable Sub SetBaseType(value As Type) Implements IBaseUI.SetBaseType
      _vBaseType = value
    End Sub

    '''<summary>Gets the overridable BaseClass Type.</summary>
    Public Overridable ReadOnly Property BaseType As Type Implements IBaseUI.BaseType
      Get
        Return _vBaseType
      End Get
    End Property

    Public Overridable ReadOnly Property IsInstance As Boolean Implements IBaseUI.IsInstance
      Get
        ' Compares only the simple type names, not namespaces. For example, BaseType
        ' DALDATORBaseForm and a BaseUI of runtime type MainForm give IsInstance False and
        ' IsInherited True. Throws ExNullParamException until SetBaseType has been called.
        If BaseType Is Nothing Then
          Throw New ExNullParamException(NameOf(BaseType))
        End If

        Return BaseUI.GetType.Name = BaseType.Name
      End Get
    End Property
    Public Overridable ReadOnly Property IsInherited As Boolean Implements IBaseUI.IsInherited
      Get
        ' Always the opposite of IsInstance, and it throws the same exception while BaseType is
        ' unset.
        If BaseType Is Nothing Then
          Throw New ExNullParamException(NameOf(BaseType))
        End If

        Return BaseUI.GetType.Name <> BaseType.Name
      End Get
    End Property


    ''' <summary>
    ''' Raised once by the constructor so the handler near the top creates the timer.
    ''' </summary>
    Private Event _New(sender As Object, e As System.EventArgs)

    Friend Sub New(vNewBaseUI As IBaseUI)
      ' Order matters here. BaseUI must be set before anything reads BaseControl, and _New is
      ' raised last so the timer is created after the rest is set. No base class is bound yet;
      ' NewDaldatorUI binds it.
      SetBaseUI(vNewBaseUI)

      EnableElementsEvents()
      EnableGuiUpdate()

      RaiseEvent _New(Me, System.EventArgs.Empty)

    End Sub

    Public Overrides Function ToString() As String
      Return DoToString()
    End Function
    Public Shared Widening Operator CType(ByVal vDALDATORBaseUI As DALDATORBaseUI) As DALDATORBaseClass
      ' Yields Nothing while no base class is bound.
      Return vDALDATORBaseUI.BaseClass
    End Operator
    Public Shared Widening Operator CType(ByVal vDALDATORBaseUI As DALDATORBaseUI) As System.Windows.Forms.Control
      Return vDALDATORBaseUI.BaseControl
    End Operator

    Public Property Name As String Implements IBaseUIProperty.Name
      Get
        Dim vBaseClassEx As IBaseClassEx = BaseClassEx
        Dim vControl As System.Windows.Forms.Control = BaseControl

        ' With a bound base class, its class name is returned instead of the control's name.
        If vBaseClassEx IsNot Nothing Then
          Return vBaseClassEx.BaseClass.ClassName
        Else
          If String.IsNullOrEmpty(vControl.Name) Then
            ' Returns the message of an ExNullParamException without throwing it, so an unnamed
            ' control with no bound base class still yields a text.
            Return New ExNullParamException(String.Format("UI.Name")).Message
          Else
            Return vControl.Name
          End If
        End If
      End Get
      Set(ByVal value As String)
        ' The comparison ignores case, so setting MainForm to mainform leaves both names unchanged
        ' and logs nothing.
        If value IsNot Nothing AndAlso Name IsNot Nothing Then
          If value.ToLower = Name.ToLower Then
            Exit Property
          End If
        End If

        Dim vBaseClassEx As IBaseClassEx = BaseClassEx
        Dim vControl As System.Windows.Forms.Control = BaseControl

        If vBaseClassEx IsNot Nothing Then
          ' Cast to DALDATORErrorClass to reach SetClassName, so the bound base class must be of
          ' that type.
          CType(vBaseClassEx.BaseClass, DALDATORErrorClass).SetClassName(value)
        End If
        Dim vOldName As String = vControl.Name
        vControl.Name = value
        WriteLineOnNameChanged(vOldName, value)
      End Set
    End Property


    Friend Overridable Sub BindElements(vArray As IEnumerable(Of Object)) Implements IBaseUIFunction.BindElements
      DoBindElements(Me, vArray, New System.EventHandler(AddressOf Element__EVENT))
    End Sub
    Friend Overridable Sub BindElements() Implements IBaseUIFunction.BindElements
      ' Without arguments, only the direct children in BaseControl.Controls are bound; nested
      ' controls and ToolStrip items need the overload that takes a list.
      DoBindElements(Me, BaseControl.Controls.Cast(Of Object)(), New System.EventHandler(AddressOf Element__EVENT))
    End Sub

    ''' <summary>
    ''' overridable: kann von InstancierKlassen überschrieben werden
    ''' </summary>
    Public Overridable Sub ReleaseElements() Implements IBaseUIFunction.ReleaseElements
      ' The base implementation always throws ExNullParamException, so a caller reaching it on a
      ' type that does not override it gets that exception.
      Throw (New ExNullParamException("ReleaseElements"))
    End Sub


    Private _vElementsEventsEnabled As Boolean
    ''' <summary>
    ''' Starts False and is set True by the constructor. While it is False, Element__EVENT ignores
    ''' every event, including PerformEvent calls.
    ''' </summary>
    Friend Overridable Sub SetElementsEventsEnabled(value As Boolean) Implements IBaseUIFunction.SetElementsEventsEnabled
      If _vElementsEventsEnabled = value Then Exit Sub
      _vElementsEventsEnabled = value
    End Sub
    Public Sub DisableElementsEvents() Implements IBaseUIFunction.DisableElementsEvents
      SetElementsEventsEnabled(False)
    End Sub
    Public Sub EnableElementsEvents() Implements IBaseUIFunction.EnableElementsEvents
      SetElementsEventsEnabled(True)
    End Sub

    Public Sub PerformEvent(vElement As Object, e As Object) Implements IBaseUIFunction.PerformEvent
      ' Runs the same Begin, Event and End sequence as a real element event, subject to
      ' ElementsEventsEnabled.
      Element__EVENT(vElement, e)
    End Sub
    Public ReadOnly Property ElementsEventsEnabled As Boolean Implements IBaseUIProperty.ElementsEventsEnabled
      Get
        Return _vElementsEventsEnabled
      End Get
    End Property

    Friend Sub Element__EVENT(sender As Object, e As Object)
      If Not _vElementsEventsEnabled Then
        Exit Sub
      End If

      ' The Begin args carry Cancel; a handler that sets it ends processing and also suppresses
      ' the End step in Finally.
      Dim vEventArgs As New DALDATOR.Framework.Core.EventArgs.EventBeginEventArgs()
      Try
        OnElementEventBegin(sender, vEventArgs)
        If vEventArgs.Cancel Then
          ' Handler Handled/Finished computing
          Exit Sub
        End If

        OnElementEvent(sender, e)

      Catch ex As Exception
        ' Exceptions from Begin or from the event are recorded on the base class when one is
        ' bound, and End still runs afterwards.
        If Basics.IsNotNullOrEmpty(BaseClass) Then
          BaseClass.SetError(ex, False)
        End If
      Finally
        ' Finally runs even after the Exit Sub above, so this Cancel test is what keeps End from
        ' running after a cancelled Begin.
        If vEventArgs IsNot Nothing AndAlso vEventArgs.Cancel Then
          ' Handler Handled/Finished computing
        Else
          Try
            OnElementEventEnd(sender, e)
          Catch ex As Exception
            ' End has its own handler, so its failure is recorded instead of escaping the
            ' element's event.
            If Basics.IsNotNullOrEmpty(BaseClass) Then
              BaseClass.SetError(ex, False)
            End If
          End Try
        End If
      End Try
    End Sub
    Public Event _EElementEventBegin(sender As Object, e As DALDATOR.Framework.Core.EventArgs.EventBeginEventArgs) Implements IBaseUIEvent._EElementEventBegin
    Protected Overridable Sub OnElementEventBegin(sender As Object, e As DALDATOR.Framework.Core.EventArgs.EventBeginEventArgs) Implements IBaseUIEvent.OnElementEventBegin
      ' When the sender needs marshalling, the call re-enters itself through the sender's own
      ' Invoke, bound late, and then logs and forwards to BaseUI on that thread. OnElementEventEnd
      ' and OnElementEvent below follow the same pattern.
      If Basics.InvokableBase(sender) Then
        sender.Invoke(New IBaseUIEvent.OnElementEventBeginDelegate(AddressOf OnElementEventBegin), New Object() {sender, e})
      Else
        WriteLineOnElementEventBegin(sender)

        BaseUI.OnElementEventBegin(sender, e)
      End If

    End Sub
    Public Event _EElementEventEnd(sender As Object, e As System.EventArgs) Implements IBaseUIEvent._EElementEventEnd
    Protected Overridable Sub OnElementEventEnd(sender As Object, e As System.EventArgs) Implements IBaseUIEvent.OnElementEventEnd
      If Basics.InvokableBase(sender) Then
        sender.Invoke(New IBaseUIEvent.OnElementEventEndDelegate(AddressOf OnElementEventEnd), New Object() {sender, e})
      Else
        WriteLineOnElementEventEnd(sender)
        BaseUI.OnElementEventEnd(sender, e)
      End If
    End Sub
    Public Event _EElementEvent(sender As Object, e As Object) Implements IBaseUIEvent._EElementEvent
    Protected Overridable Sub OnElementEvent(sender As Object, e As Object) Implements IBaseUIEvent.OnElementEvent
      If Basics.InvokableBase(sender) Then
        sender.Invoke(New IBaseUIEvent.OnElementEventDelegate(AddressOf OnElementEvent), New Object() {sender, e})
      Else
        WriteLineOnElementEvent(sender)
        BaseUI.OnElementEvent(sender, e)
      End If

    End Sub

    Friend Sub InitGuiStartValues()

      ' Runs only on first binding from NewDaldatorUI. In debug mode the control's background
      ' turns GreenYellow, and a form is set to open centred on the screen.
      With BaseClass
        If Basics.IsDebugModeRunning Then
          .ToControl.BackColor = System.Drawing.Color.GreenYellow
        End If

        If .IsBaseForm Then
          .ToForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        End If
      End With
    End Sub

    Friend Sub OnGuiUpdatingMethod(vCauser As Object, e As Object, vAsync As Boolean)
      Try
        ' A disabled update and a pending ignore both drop this request. Either way the ignore
        ' flag is cleared, so one IgnoreNextGuiUpdate swallows at most one request.
        If Not GuiUpdateEnabed Then
          _vIgnoreNextGuiUpdate = False
          Exit Sub
        End If

        ' Serializes update requests made on the control's thread. With an async request the
        ' lock covers only the posting, not the update itself. A request from another thread is
        ' passed on to the UI thread without holding this lock.
        If Basics.InvokableBase(BaseControl) Then
          OnGuiUpdating(New DALDATOR.Framework.Core.EventArgs.GuiUpdatingEventArgs(vCauser, e, vAsync))
        Else
          SyncLock Me
            OnGuiUpdating(New DALDATOR.Framework.Core.EventArgs.GuiUpdatingEventArgs(vCauser, e, vAsync))
          End SyncLock
        End If

      Catch ex As Exception
        ' A failed update stops the GUI update timer so the failure is not repeated on each tick,
        ' and the error is recorded on the base class.
        DisableGuiUpdateTimer()
        BaseClass.SetError(ex, False)
      End Try

    End Sub


    Public Sub DoBindElements(sender As Object, vArray As IEnumerable(Of Object), vEventHandler As System.EventHandler)
      ' A Nothing or empty list does nothing. Count enumerates the sequence once before the two
      ' passes below.
      If vArray Is Nothing Then
        Exit Sub
      End If

      If vArray.Count = 0 Then
        Exit Sub
      End If

      WriteLineOnDoBindElementsBegin()

      Dim vItem As Object
      ' Every item is unhooked before any is hooked, so binding the same list twice leaves each
      ' handler attached once; RemoveHandler for a handler that is not attached has no effect.
      For Each vItem In vArray
        Me.RemoveHandlerItemOnEvent(sender, vItem, vEventHandler)
      Next

      For Each vItem In vArray
        Me.AddHandlerItemOnEvent(sender, vItem, vEventHandler)
      Next

      WriteLineOnDoBindElementsEnd()
    End Sub
    Public Sub AddHandlerItemOnEvent(sender As Object, vItem As Object, vEventHandler As System.EventHandler)
      HandleItemOnEvent(sender, vItem, vEventHandler, "AddHandler")
    End Sub
    Public Sub RemoveHandlerItemOnEvent(sender As Object, vItem As Object, vEventHandler As System.EventHandler)
      HandleItemOnEvent(sender, vItem, vEventHandler, "RemoveHandler")
    End Sub
    Public Sub HandleItemOnEvent(sender As Object, vItem As Object, vEventHandler As System.EventHandler, vHandlingType As String)
      ' Attaches or detaches two handlers on one item event: ApplicationEx.Element_OnEVENT and the
      ' given handler. vHandlingType must be exactly AddHandler or RemoveHandler, and any other
      ' text changes nothing. A Nothing sender does nothing.
      If sender Is Nothing Then
        Exit Sub
      End If
      Dim senderBaseClass As DALDATORBaseClass = Nothing
      ' senderBase and senderBaseClass are used only by the log call at the end.
      Dim senderBase As IBaseClass = Basics.GetBaseClass(sender)
      If senderBase IsNot Nothing Then
        senderBaseClass = CType(senderBase, DALDATORBaseClass)
      End If

      Dim vName As String = vItem.Name
      Dim vOnEventName As String = Nothing
      ' ToolStrip items are not Controls, so they are checked in their own branch. Menu items and
      ' buttons use Click, text boxes TextChanged and combo boxes SelectedIndexChanged.
      If TypeOf vItem Is System.Windows.Forms.ToolStripItem Then

        If TypeOf vItem Is System.Windows.Forms.ToolStripMenuItem Then
          vOnEventName = "Click"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.ToolStripMenuItem).Click, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.ToolStripMenuItem).Click, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripMenuItem).Click, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripMenuItem).Click, vEventHandler
          End If

        ElseIf TypeOf vItem Is System.Windows.Forms.ToolStripButton Then
          vOnEventName = "Click"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.ToolStripButton).Click, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.ToolStripButton).Click, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripButton).Click, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripButton).Click, vEventHandler
          End If

        ElseIf TypeOf vItem Is System.Windows.Forms.ToolStripTextBox Then
          vOnEventName = "TextChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.ToolStripTextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.ToolStripTextBox).TextChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripTextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripTextBox).TextChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.ToolStripComboBox Then
          vOnEventName = "SelectedIndexChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.ToolStripComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.ToolStripComboBox).SelectedIndexChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.ToolStripComboBox).SelectedIndexChanged, vEventHandler
          End If

        End If
      Else


        ' For plain controls, Button uses Click, TextBox TextChanged, ComboBox and TabControl
        ' SelectedIndexChanged, CheckBox and RadioButton CheckedChanged, and TrackBar
        ' ValueChanged. Any other type is left alone and vOnEventName stays Nothing.
        If TypeOf vItem Is System.Windows.Forms.Button Then
          vOnEventName = "Click"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.Button).Click, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.Button).Click, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.Button).Click, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.Button).Click, vEventHandler
          End If

        ElseIf TypeOf vItem Is System.Windows.Forms.TextBox Then
          vOnEventName = "TextChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.TextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.TextBox).TextChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.TextBox).TextChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.TextBox).TextChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.ComboBox Then
          vOnEventName = "SelectedIndexChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.ComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.ComboBox).SelectedIndexChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.ComboBox).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.ComboBox).SelectedIndexChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.CheckBox Then
          vOnEventName = "CheckedChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.CheckBox).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.CheckBox).CheckedChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.CheckBox).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.CheckBox).CheckedChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.RadioButton Then
          vOnEventName = "CheckedChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.RadioButton).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.RadioButton).CheckedChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.RadioButton).CheckedChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.RadioButton).CheckedChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.TrackBar Then
          vOnEventName = "ValueChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.TrackBar).ValueChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.TrackBar).ValueChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.TrackBar).ValueChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.TrackBar).ValueChanged, vEventHandler
          End If
        ElseIf TypeOf vItem Is System.Windows.Forms.TabControl Then
          vOnEventName = "ValueChanged"
          If vHandlingType = "AddHandler" Then
            AddHandler CType(vItem, System.Windows.Forms.TabControl).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            AddHandler CType(vItem, System.Windows.Forms.TabControl).SelectedIndexChanged, vEventHandler
          ElseIf vHandlingType = "RemoveHandler" Then
            RemoveHandler CType(vItem, System.Windows.Forms.TabControl).SelectedIndexChanged, AddressOf ApplicationEx.Element_OnEVENT
            RemoveHandler CType(vItem, System.Windows.Forms.TabControl).SelectedIndexChanged, vEventHandler
          End If
        End If
      End If

      ' Called for both the remove and the add pass; the log method returns early when no event
      ' was matched.
      WriteLineOnHandleItemOnEvent(sender, vItem, vEventHandler, vHandlingType, senderBaseClass, senderBase, vOnEventName)
    End Sub


    Friend Overridable Function DoToString() As String
      Dim vIBaseUI As IBaseUI = Me.BaseUI
      Dim vIBaseClass As IBaseClass = Nothing
      Dim vBaseUIType As Type = vIBaseUI.GetType
      Dim vBaseUITypeName As String = Nothing

      Dim vBaseUIName As String = Nothing
      ' Forms and user controls are read through their concrete classes. Any other IBaseUI leaves
      ' vIBaseClass Nothing and takes the "being created" branch.
      If TypeOf vIBaseUI Is IBaseForm Then
        vIBaseClass = CType(vIBaseUI, DALDATORBaseForm).BaseClass
        vBaseUITypeName = GetType(DALDATORBaseForm).Name
        vBaseUIName = CType(vIBaseUI, DALDATORBaseForm).Name

      ElseIf TypeOf vIBaseUI Is IBaseUserControl Then
        vIBaseClass = CType(vIBaseUI, DALDATORBaseUserControl).BaseClass
        vBaseUITypeName = GetType(DALDATORBaseUserControl).Name
        vBaseUIName = CType(vIBaseUI, DALDATORBaseUserControl).Name

      End If

      ' For example, an unnamed form with no base class yet gives {null; BaseClass being
      ' created...}.
      If vIBaseClass Is Nothing Then
        ' Underlying BaseClass is still being created
        If String.IsNullOrEmpty(vBaseUIName) Then
          vBaseUIName = "null"
        Else
          vBaseUIName = vBaseUIName
        End If
        Dim vName As String = String.Format("{0}; {1}", vBaseUIName, "BaseClass being created...")
        Return "{" & vName & "}"
      Else
        ' UI-initialized and underlying Class created
        If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
          ' With Enabled_BaseClass_DisplayBaseTYPE the base type name is put in front, e.g.
          ' DALDATORBaseForm, a space and the base class text.
          Return String.Concat(vBaseUITypeName, " ", vIBaseClass.ToString)
        Else
          Return vIBaseClass.ToString
        End If
      End If
    End Function

  End Class

End Namespace
