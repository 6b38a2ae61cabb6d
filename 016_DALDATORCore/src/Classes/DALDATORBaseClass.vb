' Builds the shared base object that a framework form, user control or plain class either inherits
' or carries, and ties it into a tree of class parents and children. Construction raises the
' private _ENew event, whose handlers create the per-instance helpers: application object, thread
' collection, settings, child collection, data list and stopwatch. Dispose raises _EDisposing so
' the matching handlers tear those helpers down before the instance detaches from its parent.
' SetClassParent and SetDerivedClass hook this instance to the FormClosing, FormClosed,
' ParentChanged and Disposed events of the related controls, and those handlers drive closing and
' disposal according to how the sender relates to this instance. Errors pass upward through
' OnError, and a shared name-based Equals underlies parent checks, error copying and the equality
' operators. While a debug session runs, a single shared splash screen and trace lines report the
' closing sequence.
Imports System.ComponentModel
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.COMPONENTS

Imports System.Xml.Serialization

Namespace Classes
    <Serializable()>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    <DebuggerDisplay("{ToString}")>
    Partial Public Class DALDATORBaseClass
        Inherits DALDATORErrorClass
        Implements IBaseClass


#Region " DALDATORBaseClass support for other components"

#Region " DALDATORBaseClass support for Class Application implementation"

        ''' <summary>
        ''' Created in the _ENew handler below and disposed in the _EDisposing handler, so it is
        ''' only usable between construction and Dispose.
        ''' </summary>
        Private _vClassApp As ClassApp
        ''' <summary>
        ''' Class Application implementation support 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass_OnCreated8(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            ' BaseClass always returns Me, so the application object is built around this very
            ' instance.
            _vClassApp = New ClassApp(BaseClass)
        End Sub
        ''' <summary>
        ''' Returns the Application instance of the Class
        ''' </summary>
        Public ReadOnly Property ClassApp As ClassApp

            Get
                Return _vClassApp
            End Get
        End Property

        ''' <summary>
        ''' Class Application "End" support (Called by the collection of instances!) 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass__OnDisposing8(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing
            ' Runs during Dispose, before the instance is detached from its class parent.
            _vClassApp.Dispose()
        End Sub
#End Region


#Region " DALDATORBaseClass support for COMPONENTS.DALDATORThreadExCollection (internally implemented!)"

        ''' <summary>
        ''' ThreadEx Collection implementation support (internally implemented!)
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass_OnCreated9(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            ' Each instance owns its thread collection; it is disposed with the instance. It is the
            ' plain _vThreadExCollection: a DALDATORThreadExCollection carries a base class of its own,
            ' which would create another collection in turn.
            _vThreadExCollection = New _vThreadExCollection(Me)
        End Sub
        ''' <summary>
        ''' Created from Me in the _ENew handler and disposed with the instance; CloseMe and
        ''' CloseChild cancel its work through CancelSync when a closing sequence reaches this
        ''' instance.
        ''' </summary>
        Private _vThreadExCollection As _vThreadExCollection

        ''' <summary>
        ''' Returns the internal ClassThreadExCollection
        ''' </summary>
        Public ReadOnly Property ClassThreadExCollection As IThreadExCollection Implements IBaseClass.ClassThreadExCollection

            Get
                ' Exposed through the IThreadExCollection interface, so callers outside this class
                ' only see the interface members such as CancelSync.
                Return _vThreadExCollection
            End Get
        End Property

        ''' <summary>
        ''' ThreadEx Collection implementation "End" support (Called by the collection of instances!) 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass__OnDisposing9(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me._EDisposing
            ' Runs on every Dispose of this instance, so the collection must not be used after the
            ' base class is disposed.
            _vThreadExCollection.Dispose()
        End Sub

#End Region

#End Region


#Region " Base-Class Errorhandling         <Not For Inheritance>"

        ''' <summary>
        ''' Event is raised if the Parent was changed
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Friend Overridable Sub Control_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' A control that is already disposed gets no further work, which keeps late
            ' ParentChanged notifications from touching released handles.
            If CType(sender, Control).IsDisposed Then Exit Sub
            ' Auto scaling is switched off for the control, with its current font, each time it is
            ' re-parented.
            DeactivateAutoScaleMode(CType(sender, Control), CType(sender, Control).Font)
            ' Only framework-compatible senders carry a base class through IBaseClassEx, so the
            ' cast on the next lines needs this test first.
            If IsDALDATORFrameworkCompatible(sender) Then
                If CType(sender, Control).Parent IsNot Nothing Then
                    ' The sender's base class adopts the new parent control; SetClassParent then
                    ' adds it to that parent's child collection and binds the parent control's
                    ' events. Removing a control from its parent (Parent becomes Nothing) leaves
                    ' the class parent unchanged.
                    CType(sender, IBaseClassEx).BaseClass.SetClassParent(CType(sender, Control).Parent)
                Else
                End If
            End If
        End Sub

        ''' <summary>
        ''' Event is raised if the DALDATOR Base-User-Control will be closing by the User or by the System
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Friend Overridable Sub Control_FormClosing(ByVal sender As Object, ByVal e As  _
                                          System.Windows.Forms.FormClosingEventArgs)
            ' A handler that ran earlier may already have cancelled the close; in that case
            ' nothing here must start closing children.
            If e.Cancel Then Exit Sub
            ' ExitFunction also stops the sequence when the sender control or this base class is
            ' already disposed.
            If ExitFunction(sender, e) Then Exit Sub
            ' IsClosing stays True until Control_FormClosed or Control_Disposed resets it, so
            ' other code can tell a closing sequence is under way.
            _vIsClosing = True
            If Debug.Enabled_BaseClass Then
                Debug.WriteLine(Me, " ")
                If ClassParent Is Nothing Then
                    Debug.WriteLine(Me, "FormClosing...")
                Else
                    Debug.WriteLine(Me, "ClosingChild...")
                End If
            End If


            ' The relationship text is kept in _vRelationship with the word Class removed, so
            ' Control_Disposed can later test it for "derived" or "parent".
            _vRelationship = GetBaseClassControlRelationship(sender, Me).Replace("Class", String.Empty)
            ' Only opens the shared splash screen in a debug session and only when none is showing
            ' yet.
            ShowSplashScreen(sender, "FormClosing")
            EventHandlingDebuggerWriteLine(sender, "FormClosing", _vRelationship, "Control_FormClosing")
            ' When the sender is the class parent, the derived object is closed: a form closes
            ' itself, anything else closes its children. When the sender is the derived class,
            ' only the children are closed and their threads cancelled. Any other sender is
            ' ignored.
            If IsClassParent(sender, Me) Then
                'Me is Parent or Child
                CloseDerivedClass()
            ElseIf IsDerivedClass(sender, Me) Then
                'Me is Some Derived Class
                CloseMe()
            Else

            End If
        End Sub

        ''' <summary>
        ''' Event is raised if the DALDATOR Base-User-Control is closed by the User or by the System
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Friend Overridable Sub Control_FormClosed(ByVal sender As Object, ByVal e As  _
                                          System.Windows.Forms.FormClosedEventArgs)
            ' The closing flag is reset only when the sender and this instance are still alive; a
            ' cancelled or disposed case keeps the current value.
            If Not ExitFunction(sender, e) Then _vIsClosing = False
            EventHandlingDebuggerWriteLine(sender, "FormClosed", _vRelationship, "Control_FormClosed")
            ' Closes the splash screen only if this sender is the one that opened it, matched by
            ' Name.
            CloseSplashScreen(sender, "FormClosed")
        End Sub

        ''' <summary>
        ''' Event is raised if the DALDATOR Base-User-Control is disposed by the User or by the System
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Friend Overridable Sub Control_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Starts as Nothing and is filled after the debug output, so the trace below reflects
            ' the relationship at disposal time, not the one saved during FormClosing.
            Dim vRelationship As String = Nothing
            If Not ExitFunction(sender, e) Then
                _vIsClosing = False

                ' With no relationship saved from a FormClosing, this is a dispose without a prior
                ' close, traced as Disposing or DisposingChild depending on whether a class parent
                ' exists.
                If _vRelationship Is Nothing Then
                    If Debug.Enabled_BaseClass Then
                        Debug.WriteLine(Me, " ")
                        If ClassParent Is Nothing Then
                            Debug.WriteLine(Me, "Disposing...")
                        Else
                            Debug.WriteLine(Me, "DisposingChild...")
                        End If
                    End If
                Else
                    ' A saved derived relationship writes nothing here; a saved parent
                    ' relationship is traced as a child being disposed.
                    If _vRelationship.ToLower().Contains("derived") Then
                    ElseIf _vRelationship.ToLower().Contains("parent") Then
                        If Debug.Enabled_BaseClass Then
                            Debug.WriteLine(Me, " ")
                            Debug.WriteLine(Me, "DisposingChild...")
                        End If
                    End If
                End If

                vRelationship = GetBaseClassControlRelationship(sender, Me).Replace("Class", String.Empty)
                If vRelationship Is Nothing Then
                    Debug.WriteError(Me, "DALDATORBaseUI Relationchip not found")
                End If

                ' Disposal reuses the same splash screen logic as closing, so a dispose without a
                ' prior close also shows it in a debug session.
                ShowSplashScreen(sender, "Disposing")
                EventHandlingDebuggerWriteLine(sender, "Disposing", vRelationship, "Control_Disposed")
                ' When the sender is the class parent, DisposeDerivedClass disposes the form, user
                ' control or this class itself. When the sender is the derived class, DisposeMe
                ' disposes the sender's BaseClassEx.
                If IsClassParent(sender, Me) Then
                    'Me is Parent or Child
                    DisposeDerivedClass()
                ElseIf IsDerivedClass(sender, Me) Then
                    'Me is Some Derived Class
                    DisposeMe(sender)
                Else

                End If
                ' An empty string here is written as "null" by EventHandlingDebuggerWriteLine.
                If vRelationship Is Nothing Then
                    vRelationship = String.Empty
                    Debug.WriteError(Me, "DALDATORBaseUI Relationchip not found")
                End If

                EventHandlingDebuggerWriteLine(sender, "Disposed", vRelationship, "Control_Disposed")
            End If

            ' Runs even when ExitFunction stopped the sequence, so a splash screen opened by this
            ' sender is always closed on Disposed.
            CloseSplashScreen(sender, "Disposed")
        End Sub

        ''' <summary>
        ''' Events will be bind to the Base-Class 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        Friend Overridable Sub BindControlEvents(ByVal sender As Control)
            ' Each binding removes any existing handler before adding, so calling this twice on
            ' the same control leaves one subscription per event.
            BindControlFormClosingEvent(sender)
            BindControlFormClosedEvent(sender)
            BindControlParentChangedEvent(sender)
            BindControlDisposingEvent(sender)
            BindControlDisposedEvent(sender)
            ' The trace label is taken from _vBindReleaseEventsObjectType, which callers set just
            ' before calling; WriteEventLine clears it afterwards.
            WriteEventLine(sender, System.Reflection.MethodBase.GetCurrentMethod().Name, "Binded")
        End Sub

        ''' <summary>
        ''' Events will be release from the Base-Class
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        Friend Overridable Sub ReleaseControlEvents(ByVal sender As Control)
            ' Releasing a control that was never bound is harmless, because RemoveHandler on a
            ' handler that is not attached does nothing.
            ReleaseControlFormClosingEvent(sender)
            ReleaseControlFormClosedEvent(sender)
            ReleaseControlParentChangedEvent(sender)
            ReleaseControlDisposingEvent(sender)
            ReleaseControlDisposedEvent(sender)
            WriteEventLine(sender, System.Reflection.MethodBase.GetCurrentMethod().Name, "Released")

        End Sub

        ''' <summary>
        ''' Support the UPGRADE-Events to the Derived-Class
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overridable Sub UpgradeDerivedClassEvents()
            ' While upgrading, WriteEventLine suppresses the Released line and reports the
            ' rebinding as Upgraded, so one upgrade produces a single trace line.
            _vIsUpgrading = True
            ' The label is set before each call because WriteEventLine clears it after a write; on
            ' a suppressed release it stays set, and the second assignment keeps the bind step
            ' correct either way.
            _vBindReleaseEventsObjectType = "Derived"
            ReleaseControlEvents(DerivedClass)
            _vBindReleaseEventsObjectType = "Derived"
            BindControlEvents(DerivedClass)
            _vIsUpgrading = False
        End Sub

#Region " Friend - Base-Class Control Events Binding Private Functions"

        ''' <summary>
        ''' Bind the Base-Class with the FormClosing Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindControlFormClosingEvent(ByVal sender As Control)
            DoControlFormClosingBinding(sender, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Base-Class with the FormClosing Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseControlFormClosingEvent(ByVal sender As Control)
            DoControlFormClosingBinding(sender, "RemoveHandler")
        End Sub

        ''' <summary>
        ''' The string argument selects AddHandler or RemoveHandler in DoControlEventBinding; any
        ''' other value only removes the handler.
        ''' </summary>
        <DebuggerStepThrough()>
        Friend Sub DoControlFormClosingBinding(ByVal sender As Control, ByVal vBindControling As String)
            DoControlEventBinding(sender, "FormClosing", vBindControling)
        End Sub

        ''' <summary>
        ''' Bind the Base-Class with the FormClosed Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindControlFormClosedEvent(ByVal sender As Control)
            DoControlFormClosedBinding(sender, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Base-Class with the FormClosed Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseControlFormClosedEvent(ByVal sender As Control)
            DoControlFormClosedBinding(sender, "RemoveHandler")
        End Sub

        <DebuggerStepThrough()>
        Friend Sub DoControlFormClosedBinding(ByVal sender As Control, ByVal vBindControling As String)
            DoControlEventBinding(sender, "FormClosed", vBindControling)
        End Sub

        ''' <summary>
        ''' Bind the Base-Class with the Disposed Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindControlDisposedEvent(ByVal sender As Control)
            DoControlDisposedBinding(sender, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Base-Class with the Disposed Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseControlDisposedEvent(ByVal sender As Control)
            DoControlDisposedBinding(sender, "RemoveHandler")
        End Sub

        <DebuggerStepThrough()>
        Friend Sub DoControlDisposedBinding(ByVal sender As Control, ByVal vBindControling As String)
            DoControlEventBinding(sender, "Disposed", vBindControling)
        End Sub

        ''' <summary>
        ''' Bind the Base-Class with the Disposing Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>

        <DebuggerStepThrough()>
        Friend Sub BindControlDisposingEvent(ByVal sender As Control)
            DoControlDisposingBinding(sender, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Base-Class with the Disposing Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>

        <DebuggerStepThrough()>
        Friend Sub ReleaseControlDisposingEvent(ByVal sender As Control)
            DoControlDisposingBinding(sender, "RemoveHandler")
        End Sub

        <DebuggerStepThrough()>
        Friend Sub DoControlDisposingBinding(ByVal sender As Control, ByVal vBindControling As String)
            DoControlEventBinding(sender, "Disposing", vBindControling)
        End Sub

        ''' <summary>
        ''' Bind the Base-Class with the ParentChanged Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindControlParentChangedEvent(ByVal sender As Control)
            DoControlParentChangedBinding(sender, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Base-Class with the ParentChanged Event
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseControlParentChangedEvent(ByVal sender As Control)
            DoControlParentChangedBinding(sender, "RemoveHandler")
        End Sub
        <DebuggerStepThrough()>
        Friend Sub DoControlParentChangedBinding(ByVal sender As Control, ByVal vBindControling As String)
            DoControlEventBinding(sender, "ParentChanged", vBindControling)
        End Sub


        ''' <summary>
        ''' Central binder for all five event kinds: it resolves the sender to a Control through
        ''' GetControl and always detaches this instance's handler first. It re-attaches the handler
        ''' only when vBinding is "AddHandler". A sender that resolves to no control is skipped.
        ''' </summary>
        Private Sub DoControlEventBinding(ByVal sender As Control, _
                                          ByVal vEvent As String, _
                                              ByVal vBinding As String)
            Dim vControlStart As Control = GetControl(sender)

            If vControlStart Is Nothing Then Exit Sub
            Select Case vEvent
                Case "FormClosing"
                    ' FormClosing and FormClosed exist only on Form, so a user control or other
                    ' control gets no closing handlers, only Disposed and ParentChanged.
                    If TypeOf vControlStart Is System.Windows.Forms.Form Then
                        RemoveHandler CType(vControlStart, System.Windows.Forms.Form).FormClosing, _
                            AddressOf Control_FormClosing
                        If vBinding = "AddHandler" Then
                            AddHandler CType(vControlStart, System.Windows.Forms.Form).FormClosing, _
                           AddressOf Control_FormClosing
                        End If
                    End If

                Case "FormClosed"
                    If TypeOf vControlStart Is System.Windows.Forms.Form Then
                        RemoveHandler CType(vControlStart, System.Windows.Forms.Form).FormClosed, _
                            AddressOf Control_FormClosed
                        If vBinding = "AddHandler" Then
                            AddHandler CType(vControlStart, System.Windows.Forms.Form).FormClosed, _
                            AddressOf Control_FormClosed
                        End If
                    End If


                ' Disposing is accepted but binds nothing, so BindControlDisposingEvent and
                ' ReleaseControlDisposingEvent have no effect on the control.
                Case "Disposing"

                Case "Disposed"
                    RemoveHandler vControlStart.Disposed, _
                        AddressOf Control_Disposed
                    If vBinding = "AddHandler" Then
                        AddHandler vControlStart.Disposed, _
                            AddressOf Control_Disposed
                    End If

                Case "ParentChanged"
                    ' ParentChanged is tracked only for framework-compatible senders, matching the
                    ' test inside Control_ParentChanged.
                    If Not IsDALDATORFrameworkCompatible(sender) Then Exit Sub
                    RemoveHandler vControlStart.ParentChanged, _
                        AddressOf Control_ParentChanged
                    If vBinding = "AddHandler" Then
                        AddHandler vControlStart.ParentChanged, _
                            AddressOf Control_ParentChanged
                    End If
            End Select

        End Sub

#End Region

#Region " Base-Class Control Events State Writer"
        ''' <summary>
        ''' Label written in front of "-Events" by WriteEventLine, such as Parent or Derived; it is
        ''' cleared after each write, so every bind or release sets it again first.
        ''' </summary>
        Private _vBindReleaseEventsObjectType As String
        ''' <summary>
        ''' Reset to False on creation and set only for the duration of UpgradeDerivedClassEvents.
        ''' </summary>
        Private _vIsUpgrading As Boolean
        ''' <summary>
        ''' Bind and Release Informations will be writen to the VS-Debugger
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="vMethodeName"></param>
        ''' <param name="vHandling"></param>
        ''' <remarks></remarks>
        Private Sub WriteEventLine(ByVal sender As Object, ByVal vMethodeName As String, ByVal vHandling As String)

            ' When no label was set before a bind or release, the trace line reads
            ' UnknownObject-Events followed by the handling.
            If String.IsNullOrEmpty(_vBindReleaseEventsObjectType) Then _vBindReleaseEventsObjectType =
                "UnknownObject"
            ' During an upgrade the release half is dropped before the label is cleared, and the
            ' bind half is renamed, giving for example "Derived-Events  Upgraded".
            If _vIsUpgrading Then
                Select Case vHandling
                    Case "Released"
                        Exit Sub
                    Case "Binded"
                        vHandling = "Upgraded"
                End Select
            End If


            If Debug.Enabled_BaseClass Then WriteLine(String.Format("{0}-Events  {1}", _vBindReleaseEventsObjectType, vHandling))
            ' Cleared so the next bind or release cannot reuse a stale label.
            _vBindReleaseEventsObjectType = Nothing

        End Sub

#End Region

#End Region

#Region " DALDATORBaseClass for UserControl and Form"

#Region "IsUpgrading property not for development"
        Private Sub DALDATORBaseClass_OnCreated10(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me._ENew
            _vIsUpgrading = False
        End Sub
#End Region

#Region "ToControl for IBaseClassEx only"
        ''' <summary>
        ''' DirectCast throws when DerivedClass is not a Control, and returns Nothing when
        ''' DerivedClass is Nothing.
        ''' </summary>
        Public Overridable ReadOnly Property ToControl As Control Implements IBaseClass.ToControl
            Get
                Return DirectCast(Me.DerivedClass, Control)
            End Get
        End Property


        ''' <summary>
        ''' All-in-One Cast to the DALDATOR Framework UserControl for DerivedClasses
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Class property for development</remarks>
        Public Overridable ReadOnly Property ToUserControl As UserControl Implements IBaseClass.ToUserControl
            Get
                ' CType raises InvalidCastException when DerivedClass is not a UserControl, so
                ' callers test IsBaseUserControl first, as DisposeDerivedClass does.
                Return CType(DerivedClass, UserControl)
            End Get
        End Property

        ''' <summary>
        ''' All-in-One Cast to the DALDATOR Framework Form for DerivedClasses
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Class property for development only</remarks>
        Public Overridable ReadOnly Property ToForm As Form Implements IBaseClass.ToForm
            Get
                ' CType raises InvalidCastException when DerivedClass is not a Form; the closing
                ' and disposal code calls this only after IsBaseForm is True.
                Return CType(DerivedClass, Form)
            End Get
        End Property

        Private Sub DALDATORBaseClass__OnDisposing10(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me._EDisposing

        End Sub
#End Region
#End Region

#Region " Base-Class Splash Screen  <Not For Development or Inheritance>"

        ''' <summary>
        ''' Hold the instance of ClosingSplasScreen to view if it is running or not
        ''' </summary>
        Friend Shared WithEvents SharedClosingSplashScreen As ClosingSplashScreen
        ''' <summary>
        ''' The Obect that called the ClosingSplashScreen
        ''' </summary>
        Friend Shared SharedSender As Object

        ''' <summary>
        ''' At most one splash screen exists for the whole process, because the form and its sender
        ''' are Shared. The first closing or disposing event during a debug session opens it, and
        ''' later events from any instance leave it alone.
        ''' </summary>
        Friend Sub ShowSplashScreen(ByVal sender As Object, ByVal vEvent As String)
            If IsDebugModeRunning Then
                If SharedClosingSplashScreen Is Nothing Then
                    If IsDisposed Then Exit Sub
                    ' The relationship is kept in _vGlobalRelationship so CloseSplashScreen can
                    ' write the same relationship text when the splash screen closes.
                    _vGlobalRelationship = GetBaseClassControlRelationship(sender, Me).Replace("Class", String.Empty)
                    EventHandlingDebuggerWriteLine(sender, vEvent, _vGlobalRelationship, "CloseSplashScreen")
                    SharedClosingSplashScreen = New ClosingSplashScreen(GetBaseClass(sender))
                    SharedClosingSplashScreen.Show()
                    SharedClosingSplashScreen.TopMost = True
                    ' Storing the sender lets only that same sender close the splash screen later
                    ' in CloseSplashScreen.
                    SharedSender = sender
                End If
            End If
        End Sub

        ''' <summary>
        ''' Closes, disposes and clears the shared splash screen, so the next closing sequence can
        ''' open a new one.
        ''' </summary>
        Friend Sub CloseSplashScreen(ByVal sender As Object, ByVal vEvent As String)
            If Not SharedClosingSplashScreen Is Nothing Then
                ' The comparison is late-bound on Name, so both objects need a Name member; two
                ' different controls with the same Name also match.
                If SharedSender.Name = sender.Name Then
                    SharedClosingSplashScreen.Close()
                    SharedClosingSplashScreen.Dispose()
                    SharedClosingSplashScreen = Nothing
                    EventHandlingDebuggerWriteLine(sender, vEvent, _vGlobalRelationship, "CloseSplashScreen")
                End If
            End If
        End Sub

#End Region

#Region " Base-Class States Writer"
        ''' <summary>
        ''' _vGlobalRelationship serves the splash screen trace and _vRelationship the closing and
        ''' disposal trace; both hold relationship text with the word Class removed.
        ''' </summary>
        Private _vGlobalRelationship As String, _vRelationship As String
        ''' <summary>
        ''' Formats one trace line as relationship in upper case, sender name and event, for example
        ''' sender Form1, event FormClosing, relationship Parent gives "PARENT&gt;
        ''' Form1__FormClosing...". The three dots are added because the event name contains "ing".
        ''' </summary>
        Private Sub EventHandlingDebuggerWriteLine(ByVal sender As Object, _
                                                   ByVal vEvent As String, _
                                                   ByVal vRelationchip As String, ByVal vState As String)
            ' Empty arguments become the text "null", so the String.Format and ToUpper calls below
            ' always get a value.
            If String.IsNullOrEmpty(vRelationchip) Then vRelationchip = "null"
            If String.IsNullOrEmpty(vEvent) Then vEvent = "null"
            If String.IsNullOrEmpty(vState) Then vState = "null"

            Dim vData As String = String.Format("{2}> {0}__{1}", sender.Name, (vEvent & IIf(vEvent.Contains("ing"), "...", String.Empty)), vRelationchip.ToUpper)
            Select Case vState
                ' A long separator is appended only for the splash screen states with FormClosing
                ' or Disposed, marking the start and end of a closing sequence in the trace.
                Case "ShowSplashScreen", "CloseSplashScreen"
                    Select Case vEvent
                        Case "FormClosed"

                        Case "Disposing"

                        Case "FormClosing"
                            vData &= " ========================================================================"
                        Case "Disposed"
                            vData &= " ========================================================================"
                    End Select
                Case Else
            End Select
            If Debug.Enabled_BaseClass Then WriteLine(vData)

        End Sub

#End Region

#Region " Base-Class Closing & Disposing procedure  <Not For Inheritance or Development>"


        ''' <summary>
        ''' Returns True when the closing sequence must stop: a FormClosingEventArgs already
        ''' cancelled, a disposed sender control, or a disposed base class. The sender must be a
        ''' Control, since it is cast without a type test.
        ''' </summary>
        Private Function ExitFunction(ByVal sender As Object, ByVal e As Object) As Boolean
            If TypeOf e Is FormClosingEventArgs AndAlso _
                CType(e, FormClosingEventArgs).Cancel Then Return True
            If CType(sender, Control).IsDisposed Then
                Return True
            End If
            If IsDisposed Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Disposes whichever kind of object this base class stands for; for a plain class it is
        ''' Dispose on Me, which raises _EDisposing and detaches from the parent.
        ''' </summary>
        Private Sub DisposeDerivedClass()
            If IsBaseForm Then
                ToForm.Dispose()
            ElseIf IsBaseUserControl Then
                ToUserControl.Dispose()
            ElseIf IsBaseClass Then
                Dispose()
            End If
        End Sub

        ''' <summary>
        ''' A form is closed through Form.Close, which raises FormClosing and FormClosed again for
        ''' the bound handlers; any other kind only closes its children.
        ''' </summary>
        Private Sub CloseDerivedClass()
            If IsBaseForm Then
                ToForm.Close()
            Else
                CloseMe()
            End If
        End Sub


        ''' <summary>
        ''' The Do loop runs at most once: it visits the children in order and leaves at once when
        ''' the child count drops, since closing a child form can remove it from the collection
        ''' during enumeration. Children after that point are not visited in this call. The
        ''' instance's own threads are cancelled afterwards in every case.
        ''' </summary>
        Private Sub CloseMe()
            Dim vCount As Integer
            Do
                vCount = ClassChilds.Count
                For Each vChild As Object In ClassChilds()
                    CloseChild(GetBaseClass(vChild))
                    If ClassChilds.Count < vCount Then Exit Do
                Next
                Exit Do
            Loop
            ClassThreadExCollection.CancelSync()
        End Sub

        ''' <summary>
        ''' Returns True only for a child form, which closes itself; a child user control or class
        ''' only has its threads cancelled and returns False, and a Nothing child returns the
        ''' default False.
        ''' </summary>
        Private Function CloseChild(ByVal vChild As IBaseClass) As Boolean
            If vChild IsNot Nothing Then
                If vChild.IsBaseForm Then
                    vChild.ToForm.Close()
                    Return True
                ElseIf vChild.IsBaseUserControl Then
                    vChild.ClassThreadExCollection.CancelSync()
                ElseIf vChild.IsBaseClass Then
                    vChild.ClassThreadExCollection.CancelSync()
                End If
                Return False
            Else
            End If

        End Function

        ''' <summary>
        ''' The sender must implement IBaseUI, since it is cast directly to reach its BaseClassEx.
        ''' </summary>
        Private Sub DisposeMe(ByVal sender As Object)
            CType(sender, IBaseUI).BaseClassEx.Dispose()
        End Sub

#End Region

#Region " DALDATORBaseClass properties for the Base and its Implementations"

#Region " DALDATORBaseClass property for Class Base-Settings implementation"

        ''' <summary>
        ''' Created from Me in the _ENew handler and disposed on _EDisposing, like the other
        ''' per-instance helpers.
        ''' </summary>
        Private _vDALDATORBaseSettings As DALDATORBaseSettings
        ''' <summary>
        ''' Class Base-Settings implementation support 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass_OnCreated11(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            _vDALDATORBaseSettings = New DALDATORBaseSettings(Me)
        End Sub

        ''' <summary>
        ''' Returns the BaseSettings instance of the Class
        ''' </summary>
        Public ReadOnly Property BaseSettings As DALDATORBaseSettings Implements IBaseClass.BaseSettings

            Get
                Return _vDALDATORBaseSettings
            End Get
        End Property

        ''' <summary>
        ''' Class Base-Settings "End" support (Called by the collection of instances!) 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub DALDATORBaseClass__OnDisposing11(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing
            _vDALDATORBaseSettings.Dispose()
        End Sub
#End Region

#Region " DALDATORBaseClass ClassParent implementation"
        ''' <summary>
        ''' Hold the Classes Parent
        ''' </summary>
        ''' <remarks></remarks>
        Private _vClassParent As Object

        Private Sub DALDATORBaseClass_OnCreated3(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            _vClassParent = Nothing
        End Sub

        ''' <summary>
        ''' Can set or remove a Class-Parent Reference
        ''' </summary>
        ''' <param name="value">the Class-Parent</param>
        ''' <remarks></remarks>
        Public Overridable Sub SetClassParent(ByVal value As Object) Implements IBaseClass.SetClassParent
            ' Both values are kept so the old parent can be released after the field already holds
            ' the new one.
            Dim vOldClassParent As Object = ClassParent
            Dim vNewClassParent As Object = value

            ' Uses the shared name-based Equals, so a new parent that only matches the old one by
            ' class name and type, or by control name, is treated as unchanged and nothing is
            ' rebound.
            If Equals(vOldClassParent, vNewClassParent) Then Exit Sub
            ' A current child cannot become the parent, which prevents a direct parent-child
            ' cycle.
            If ClassChilds.Contains(value) = True Then Exit Sub
            _vClassParent = vNewClassParent

            ' IIf returns Object, and the string concatenation converts it, giving for example
            ' "ParentAdded" or "ParentRemoved".
            If Debug.Enabled_BaseClass Then WriteLine("Parent" & IIf(vNewClassParent Is Nothing, "Removed", "Added"))
            If vOldClassParent IsNot Nothing Then
                ' The label is set before each of the two calls because WriteEventLine clears it
                ' after each bind or release.
                _vBindReleaseEventsObjectType = "Parent"
                ReleaseBaseClassFromClassParent(vOldClassParent)
            End If
            If vNewClassParent IsNot Nothing Then
                _vBindReleaseEventsObjectType = "Parent"
                BindBaseClassWithClassParent(vNewClassParent)
            End If
        End Sub

#Region " ClassParent Bind and Release Procedures "

        ''' <summary>
        ''' Add an EventHandler of another Baseclass WithControl onBase-Class Disposing
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindBaseClassWithClassParent(ByVal vParent As Object)
            DoBaseClassBindingWithClassParent(vParent, "AddHandler")
        End Sub

        ''' <summary>
        ''' Remove an EventHandler of another Baseclass WithControl onBase-Class Disposing
        ''' </summary>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseBaseClassFromClassParent(ByVal vParent As Object)
            DoBaseClassBindingWithClassParent(vParent, "RemoveHandler")
        End Sub

        ''' <summary>
        ''' Does two things in order: it keeps the parent's child collection in step, then binds or
        ''' releases the parent control's events. Only a framework-compatible parent with a base
        ''' class gets the child collection update; any parent that resolves to a control still has
        ''' its events bound or released.
        ''' </summary>
        Friend Sub DoBaseClassBindingWithClassParent(ByVal vParent As Object, ByVal vBinding As String)
            If vParent Is Nothing Then Exit Sub
            Dim vBaseClass As IBaseClass
            Dim vClassChilds As DALDATORChildColloction
            If IsDALDATORFrameworkCompatible(vParent) Then
                vBaseClass = GetBaseClass(vParent)
                If vBaseClass IsNot Nothing Then
                    vClassChilds = vBaseClass.ClassChilds
                    If vClassChilds IsNot Nothing Then
                        Select Case vBinding
                            Case "AddHandler"
                                ' The object stored is DerivedClass when present, otherwise Me, so
                                ' the parent's children list the visible form or control rather
                                ' than the base class when one exists.
                                If Not vClassChilds.Contains(Me) Then
                                    If DerivedClass IsNot Nothing Then
                                        vClassChilds.Add(DerivedClass)
                                    Else
                                        vClassChilds.Add(Me)
                                    End If
                                End If
                            Case "RemoveHandler"
                                If vClassChilds.Contains(Me) Then
                                    If DerivedClass IsNot Nothing Then
                                        vClassChilds.Remove(DerivedClass)
                                    Else
                                        vClassChilds.Remove(Me)
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If

            ' Binding the parent control's events lets this instance react when the parent closes,
            ' is disposed or is re-parented.
            Select Case vBinding
                Case "AddHandler"
                    BindBaseClassWithControlEvents(vParent)
                Case "RemoveHandler"
                    ReleaseBaseClassFromControlEvents(vParent)

            End Select
        End Sub

#End Region

#Region " ClassParent Control Events Bind and Release Procedures "

        ''' <summary>
        ''' Bind the Baseclass WithControl Events
        ''' </summary>
        ''' <param name="vObject"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub BindBaseClassWithControlEvents(ByVal vObject As Object)
            DoBaseClassBindingWithControlEvents(vObject, "AddHandler")
        End Sub

        ''' <summary>
        ''' Release the Baseclass WithControl Events
        ''' </summary>
        ''' <param name="vObject"></param>
        ''' <remarks></remarks>
        <DebuggerStepThrough()>
        Friend Sub ReleaseBaseClassFromControlEvents(ByVal vObject As Object)
            DoBaseClassBindingWithControlEvents(vObject, "RemoveHandler")
        End Sub

        ''' <summary>
        ''' Objects that do not resolve to a Control through GetControl are skipped, so a plain
        ''' class parent gets a child entry but no event bindings.
        ''' </summary>
        Friend Sub DoBaseClassBindingWithControlEvents(ByVal vObject As Object, ByVal vBinding As String)
            If vObject Is Nothing Then Exit Sub
            Dim vObjectControl As Control = GetControl(vObject)
            If vObjectControl Is Nothing Then Exit Sub

            Select Case vBinding
                Case "AddHandler"
                    BindControlEvents(vObjectControl)
                Case "RemoveHandler"
                    ReleaseControlEvents(vObjectControl)
            End Select
        End Sub

#End Region

#Region " ClassParent Properties "


        ''' <summary>
        ''' The Parent of this 
        ''' </summary>
        <XmlIgnore()> Public Overridable ReadOnly Property ClassParent As Object Implements IBaseClass.ClassParent
            Get
                Return _vClassParent
            End Get
        End Property

        ''' <summary>
        ''' Returns the top DALDATOR BaseClass of the this DALDATOR component 
        ''' </summary>
        Public Overridable ReadOnly Property ClassTopClass As IBaseClass
            Get
                ' The type's Name string selects the branch inside GetClassTop.
                Return GetClassTop(GetType(IBaseClass).Name)
            End Get
        End Property

        ''' <summary>
        ''' Returns the top DALDATOR Baseclass-Implementation BaseUserControl of this DALDATOR component 
        ''' </summary>
        Public ReadOnly Property ClassTopControl As IBaseUserControl
            Get
                Return GetClassTop(GetType(IBaseUserControl).Name)
            End Get
        End Property


        ''' <summary>
        ''' Returns the top DALDATOR Derviedclass object of the Baseclass-Implemntation
        ''' </summary>
        ''' <remarks>this object is not derived of Base-Class or BaseClassEx components</remarks>
        Private Function GetClassTop(ByVal vTargetBase As String) As Object
            ' ClassParents lists the nearest parent first, so the loop below walks from the
            ' outermost parent inward and returns the topmost match.
            Dim vTopObjects() As Object = Me.ClassParents


            If vTopObjects IsNot Nothing Then
                For x As Integer = vTopObjects.Length - 1 To 0 Step -1
                    Dim vBase As IBaseClass = GetBaseClass(vTopObjects(x))
                    If vBase IsNot Nothing Then
                        Select Case vTargetBase
                            Case GetType(IBaseClass).Name
                                ' For the class kind the parent entry itself is returned; for the
                                ' user control and form kinds the parent's DerivedClass is
                                ' returned instead.
                                If vBase.IsBaseClass Then Return vTopObjects(x)
                            Case GetType(IBaseUserControl).Name
                                ' For example, with ClassParents holding a user control base U at
                                ' index 0 and a form base F at index 1, the form search returns
                                ' F's DerivedClass at x = 1, while the user control search skips F
                                ' and returns U's DerivedClass at x = 0.
                                If vBase.IsBaseUserControl Then Return vBase.DerivedClass
                            Case GetType(IBaseForm).Name
                                If vBase.IsBaseForm Then Return vBase.DerivedClass
                        End Select
                    End If

                Next
            End If
            ' Nothing when there is no parent chain or no parent of the requested kind.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the top DALDATOR Baseclass-Implementation BaseForm for this DALDATOR component
        ''' </summary>
        <XmlIgnore()> Public ReadOnly Property ClassTopForm As IBaseForm Implements IBaseClass.ClassTopForm
            Get
                Dim vRTN As Object = GetClassTop(GetType(IBaseForm).Name)
                ' When no parent is a form and this instance itself is a form, the top form is its
                ' own DerivedClass.
                If vRTN Is Nothing AndAlso
                   IsBaseForm Then
                    Return DerivedClass
                Else
                    Return vRTN
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns the top DALDATOR Derviedclass object of the ClassParents
        ''' </summary>
        ''' <remarks>this object is not derived of Base-Class or BaseClassEx components</remarks>
        Public Overridable ReadOnly Property ClassTopParent As Object
            Get
                Dim vTopObjects() As Object = Me.ClassParents
                ' ClassParents always returns an array, possibly empty, so the last element is the
                ' outermost parent when any exists.
                If vTopObjects.Length = 0 Then Return Nothing
                Return vTopObjects(vTopObjects.Length - 1)
            End Get
        End Property

        ''' <summary>
        ''' Returns all ClassParents information of the ClassParent 
        ''' </summary>
        Public Overridable ReadOnly Property ClassParents As Object()
            Get
                ' Rebuilt on every read by walking the parent chain, so the result reflects the
                ' current parents and a new array is returned each time.
                Return GetParents(Me, New List(Of Object)).ToArray()
            End Get
        End Property

        ''' <summary>
        ''' Adds each parent's base class to vCollection, nearest first, by following ClassParent
        ''' recursively. A base class already in the list stops the walk, so a cyclic chain ends
        ''' instead of recursing forever. Entries are base classes, not the controls that set them.
        ''' </summary>
        Private Function GetParents(ByVal vChildBaseClass As IBaseClass, ByVal vCollection As List(Of Object)) As  _
            List(Of Object)

            ' An empty branch: a child without a parent ends the recursion and returns the list
            ' unchanged.
            If vChildBaseClass Is Nothing OrElse vChildBaseClass.ClassParent Is Nothing Then
            Else
                Dim vClassParentBaseClass As DALDATORBaseClass
                vClassParentBaseClass = GetBaseClass(vChildBaseClass.ClassParent)
                If Not vCollection.Contains(vClassParentBaseClass) Then
                    vCollection.Add(vClassParentBaseClass)
                    If GetBaseClass(vClassParentBaseClass) IsNot Nothing Then
                        vCollection = GetParents(vClassParentBaseClass, vCollection)
                    End If
                End If
            End If


            Return vCollection
        End Function

#End Region

#End Region

#Region " DALDATORBaseClass ClassChild and ClassData implementation"

#Region " DALDATORBaseClass ClassChilds implementation"
        Private Sub DALDATORBaseClass__OnDisposing3(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing
        End Sub

        ''' <summary>
        ''' Setting the parent to Nothing runs the release path of SetClassParent, which removes
        ''' this instance from the old parent's children and unbinds the parent control's events.
        ''' </summary>
        Private Sub DoSetClassParentEmpty()
            SetClassParent(Nothing)
        End Sub

#End Region
#End Region

        ''' <summary>
        ''' All Child objects of this Base-Class
        ''' </summary>
        ''' <remarks></remarks>
        Private _vClassChilds As DALDATORChildColloction

        <XmlIgnore()> Public ReadOnly Property ClassChilds As DALDATORChildColloction Implements IBaseClass.ClassChilds
            Get
                ' The collection is created in the _ENew handler and disposed in the _EDisposing
                ' handler.
                Return _vClassChilds
            End Get
        End Property

        Private Sub DALDATORBaseClass_OnCreated4(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            ' The collection is built with Me as its owner.
            _vClassChilds = New DALDATORChildColloction(Me)
        End Sub

        ''' <summary>
        ''' Sets Child objects of this Base-Class
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetClassChilds(ByVal vChilds As ICollection(Of Object))
            ' Adds the given objects without the parent bookkeeping of SetClassParent, so their
            ' ClassParent is not changed by this call.
            ClassChilds.AddRange(vChilds)
        End Sub

        ''' <summary>
        ''' Sets Child objects of this Base-Class
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetClassChild(ByVal vChild As Object)
            ClassChilds.Add(vChild)
        End Sub


        ''' <summary>
        ''' Clears the error on this instance, its children and its class parent. Each parent
        ''' repeats the same check, so clearing walks up the chain until it reaches an instance
        ''' without an error.
        ''' </summary>
        Public Overrides Sub ClearLastError()
            If IsError Then
                MyBase.ClearLastError()
                ClassChilds.ClearLastError()
                Dim vBaseClass As IBaseClass = GetBaseClass(ClassParent)
                If vBaseClass IsNot Nothing Then
                    vBaseClass.ClearLastError()
                End If
            End If
        End Sub

        Public Overrides Sub SetError(ByVal exception As Exception, Optional ByVal vThrowException As Boolean = True)
            ' The instance is checked with CheckIfNullOrEmpty before the error is recorded in the
            ' base error class.
            CheckIfNullOrEmpty(Me)
            MyBase.SetError(exception, vThrowException)
        End Sub

        Protected Friend Overrides Sub CopyError(ByVal e As ErrorEventArgs)
            MyBase.CopyError(e)
        End Sub

        Protected Friend Overrides Sub CopyError(ByVal value As IError)
            ' Equals here resolves to the overridden instance Equals, which calls the shared
            ' name-based Equals with Me, so an error object that matches this instance is not
            ' copied onto itself.
            Dim vFlag As Boolean = Equals(value)
            If Not vFlag Then
                MyBase.CopyError(value)
            End If
        End Sub

        Public Overrides ReadOnly Property IsSourceError As Boolean
            Get
                ' Source identity uses the same name-based Equals, so an object with the same
                ' class name and type counts as the source.
                Return Equals(SourceError)

            End Get
        End Property

        Protected Friend Overrides Sub OnError(ByVal e As ErrorEventArgs)

            ' An error is first offered to the class parent: when a parent exists and is not a
            ' hidden form, the error is copied here and forwarded to it, and the parent repeats
            ' the step. A hidden parent form, or no parent, makes this instance dispatch the error
            ' itself.
            Dim vBaseClass As IBaseClass = GetBaseClass(ClassParent)
            If vBaseClass IsNot Nothing Then
                If vBaseClass.IsBaseForm AndAlso Not vBaseClass.ToForm.Visible Then
                Else
                    CopyError(e)
                    vBaseClass.OnError(e)
                    Exit Sub
                End If
            End If
            ' The local dispatch depends on how the base class is attached: the inherited mode
            ' uses the base class handler, the implemented mode calls the derived class through
            ' IBaseClass, and the extended modes go through GetBaseClassEx.
            CopyError(e)
            If IsInherited Then
                MyBase.OnError(e)
            ElseIf IsImplemented Then
                CType(DerivedClass, IBaseClass).OnError(e)
            ElseIf IsImplementedEx OrElse IsInheritedEx Then
                GetBaseClassEx(DerivedClass).OnError(e)
            End If
        End Sub

        Private Sub DALDATORBaseClass__OnDisposing4(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing
            ' Disposing the children collection happens before the instance leaves its own parent
            ' in Dispose.
            ClassChilds.Dispose()
        End Sub
#End Region

#Region " DALDATORBaseClass ClassData implementation"
        ''' <summary>
        ''' Starts as an empty list; SetClassData replaces it with the caller's sequence instead of
        ''' copying items into it.
        ''' </summary>
        Private _vClassData As List(Of Object)
        Private Sub DALDATORBaseClass_OnCreated2(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            _vClassData = New List(Of Object)
        End Sub

        Public Sub SetClassData(ByVal vParamArray As IEnumerable(Of Object))
            ' The field is assigned the caller's sequence itself, so later changes to a passed
            ' list show up in ClassData.
            _vClassData = vParamArray
        End Sub


        ''' <summary>
        ''' All Data objects of this Base-Class
        ''' </summary>
        ''' <remarks></remarks>
        <XmlIgnore()> Public ReadOnly Property ClassData As Object()
            Get
                ' ToArray returns a new array on each read, so callers cannot change the stored
                ' list through it.
                Return _vClassData.ToArray
            End Get
        End Property

        Private Sub DALDATORBaseClass_OnDisposing2(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing
            ' Clears the stored list on Dispose; when SetClassData was given a list, that caller's
            ' list is cleared too.
            _vClassData.Clear()
        End Sub

#End Region

#Region " DALDATORBaseClass StopwatchID implementation Optional!"
        ''' <summary>
        ''' Created on _ENew, so StopwatchID is only Nothing before construction completes.
        ''' </summary>
        Private _vStopwatchID As IStopwatchID
        Private Sub DALDATORBaseClass_OnCreated1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._ENew
            _vStopwatchID = New StopwatchID
        End Sub

        ''' <summary>
        ''' Each raised error stops a running stopwatch with its own lock id, so a timing in
        ''' progress ends at the failure.
        ''' </summary>
        Private Sub DALDATORBaseClass__OnError1(ByVal sender As Object, ByVal e As ErrorEventArgs) Handles Me._EError
            If Me.StopwatchID Is Nothing Then Exit Sub
            If Me.StopwatchID.IsRunning Then
                Me.StopwatchID.Stop(Me.StopwatchID.LockID)
            End If
        End Sub

        ''' <summary>
        ''' Returns the StopwatchID instance of the Class
        ''' </summary>
        Public ReadOnly Property StopwatchID As IStopwatchID Implements IBaseClass.StopwatchID

            Get
                Return _vStopwatchID
            End Get
        End Property

        Private Sub DALDATORBaseClass__OnDisposing1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me._EDisposing


        End Sub
#End Region

#Region " DALDATORBaseClass property for Shared.Equals for the DALDATOR.Framework in all Developments"

#Region " DALDATORBaseClass.Equals procedure"


        ''' <summary>
        ''' Compares one by one the related components 
        ''' </summary>
        ''' <param name="obj1">A DALDATOR.Framework Component or other</param>
        ''' <param name="obj2">A DALDATOR.Framework Component or other</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Equals(ByVal obj1 As Object, ByVal obj2 As Object) As Boolean
            ' Two Nothing values are equal, one Nothing is not equal to anything else.
            If obj1 Is Nothing AndAlso obj2 Is Nothing Then Return True
            If obj1 Is Nothing Then Return False
            If obj2 Is Nothing Then Return False
            Dim vString1 As String = Nothing
            If TypeOf obj1 Is String Then vString1 = CType(obj1, String)
            Dim vString2 As String = Nothing
            If TypeOf obj2 Is String Then vString2 = CType(obj2, String)

            ' When either side is a non-empty string, only the two strings are compared, for
            ' example "Main" against a control gives "Main" = Nothing, which is False.
            If Not String.IsNullOrEmpty(vString1) OrElse Not String.IsNullOrEmpty(vString2) Then
                Return vString1 = vString2
            End If

            ' When either side resolves to a framework base class, the result comes from the =
            ' operator below, which compares ClassName and ClassType.Name; a base class against a
            ' non-base object is False.
            Dim vBaseClass1 As DALDATORBaseClass = GetBaseClass(obj1), vBaseClass2 As DALDATORBaseClass = GetBaseClass(obj2)
            If vBaseClass1 IsNot Nothing OrElse vBaseClass2 IsNot Nothing Then
                Return vBaseClass1 = CType(vBaseClass2, IBaseClass)
            End If

            ' Controls compare by Name only, so two different controls named "Button1" count as
            ' equal.
            Dim vControl1 As Control = GetControl(obj1), vControl2 As Control = GetControl(obj2)
            If vControl1 IsNot Nothing OrElse vControl2 IsNot Nothing Then
                If vControl1 Is Nothing AndAlso vControl2 Is Nothing Then Return True
                If vControl1 Is Nothing OrElse vControl2 Is Nothing Then Return False
                Return vControl1.Name = vControl2.Name
            End If

            ' As a last step, objects of any other kind count as equal when their runtime type
            ' names match, so two distinct List(Of Object) instances are equal here.
            Dim vTypeName1 As String = Nothing
            If obj1 IsNot Nothing Then vTypeName1 = obj1.GetType.Name
            Dim vTypeName2 As String = Nothing
            If obj2 IsNot Nothing Then vTypeName2 = obj2.GetType.Name

            If vTypeName1 IsNot Nothing OrElse vTypeName2 IsNot Nothing Then
                Return vTypeName1 = vTypeName2
            Else
                Return False
            End If

        End Function

#End Region

#End Region

#Region " DALDATORBaseClass support for the MessageBoxEx "

        ''' <summary>
        ''' Private event raised once by each constructor after MyBase.New; the Handles Me._ENew
        ''' methods in this class use it to create their per-instance fields.
        ''' </summary>
        Private Event _ENew(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Sub New(ByVal vInheriting As Boolean)
            MyBase.New(vInheriting)
            ' Raised only after the base error class is constructed, so the helpers are created
            ' for an object whose base part is ready.
            RaiseEvent _ENew(Me, System.EventArgs.Empty)
        End Sub

        Public Sub New(ByVal vToImplementedDerivedClass As IBaseClassEx)
            MyBase.New(vToImplementedDerivedClass)
            RaiseEvent _ENew(Me, System.EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' For a class that is its own derived class, named after the given type.
        ''' </summary>
        Public Sub New(ByVal vClassType As System.Type)
            ' The class acts as its own derived class here; SetClassType then raises
            ' ClassTypeChanged when the type differs from the one set by the base constructor.
            Me.New(True)
            SetClassType(vClassType)
        End Sub

#End Region


#Region " DALDATORBaseClass Procedures and Properties for the Base and its Implementations"


        ''' <summary>
        ''' Empty by default; SetBaseClass1 routes the IBaseClass.SetBaseClass call here so derived
        ''' types can override it.
        ''' </summary>
        Protected Friend Overridable Sub SetBaseClass(ByVal value As IBaseClass)
        End Sub
        Private Sub SetBaseClass1(ByVal value As IBaseClass) Implements IBaseClass.SetBaseClass
            SetBaseClass(value)
        End Sub


        ''' <summary>
        ''' Free value set through SetClassTag and read through ClassTag; nothing in this class
        ''' interprets it.
        ''' </summary>
        Private _vClassTag As Object
        Public Overridable Sub SetClassTag(ByVal value As Object)
            _vClassTag = value
        End Sub


        Protected Friend Overrides Sub SetDerivedClass(ByVal value As Object)

            ' Setting a derived object of the same runtime type name as the current one is
            ' ignored, so its event bindings stay as they are.
            If value IsNot Nothing Then
                If DerivedClass IsNot Nothing Then
                    If Equals(DerivedClass.GetType().Name, value.GetType().Name) Then Exit Sub
                End If
            End If
            ' The old derived control's events are released before the switch, so the previous
            ' control no longer drives this instance's closing or disposal.
            If DerivedClass IsNot Nothing AndAlso GetControl(DerivedClass) IsNot Nothing Then
                _vBindReleaseEventsObjectType = "Derived"
                ReleaseBaseClassFromControlEvents(DerivedClass)
            End If
            MyBase.SetDerivedClass(value)

            ' Only a derived object that resolves to a control gets event bindings; plain objects
            ' become the derived class without them.
            If DerivedClass IsNot Nothing AndAlso GetControl(DerivedClass) IsNot Nothing Then
                _vBindReleaseEventsObjectType = "Derived"
                BindBaseClassWithControlEvents(DerivedClass)
            End If
        End Sub

        ''' <summary>
        ''' Chooses what to serialize: this base class when there is no derived object, the
        ''' BaseClassEx of a derived user control, otherwise the derived object itself. A derived
        ''' user control must also implement IBaseClassEx, since the cast is unchecked.
        ''' </summary>
        Public Overridable Sub SaveAsXmlFile(ByVal vXmlPath As String)
            If DerivedClass Is Nothing Then
                XmlSerialize(vXmlPath, Me)
            Else
                If TypeOf DerivedClass Is DALDATOR.Core.INTERFACEs.IBaseUserControl Then
                    XmlSerialize(vXmlPath, (CType(DerivedClass, DALDATOR.Core.INTERFACEs.IBaseClassEx).BaseClassEx))
                Else
                    XmlSerialize(vXmlPath, DerivedClass)
                End If
            End If
        End Sub

        Public Shared Function OpenXmlFile(ByVal vXmlPath As String, ByVal vType As Type) As Object
            Return XmlDeserialize(vXmlPath, vType)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Instance equality is the shared name-based Equals with Me as the first argument.
            Return Equals(Me, obj)
        End Function

        ''' <summary>
        ''' Return always the Base-Class as Me (DALDATORBaseClass)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Me is the interface object</remarks>
        Public Overridable ReadOnly Property BaseClass As IBaseClass Implements IBaseClass.BaseClass
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Returnds the ClassTag property
        ''' </summary>
        Public Overridable ReadOnly Property ClassTag As Object Implements IBaseClass.ClassTag

            Get
                Return _vClassTag

            End Get
        End Property

        ''' <summary>
        ''' Shadows the inherited member only to expose it through IBaseClass.IsDisposed; the value
        ''' is the base class's own.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsDisposed As Boolean Implements IBaseClass.IsDisposed

            Get
                Return MyBase.IsDisposed
            End Get
        End Property

        ''' <summary>
        ''' True only while Dispose raises _EDisposing and detaches from the parent, so handlers
        ''' running during teardown can detect it.
        ''' </summary>
        Private _vIsDisposing As Boolean
        Protected Overridable ReadOnly Property IsDisposing As Boolean

            Get
                Return _vIsDisposing
            End Get
        End Property


        ''' <summary>
        ''' Set in Control_FormClosing and reset in Control_FormClosed or Control_Disposed.
        ''' </summary>
        Private _vIsClosing As Boolean
        ''' <summary>
        ''' Returns if DALDATOR controls are closing 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(True)> Public Overridable ReadOnly Property IsClosing As Boolean
            Get
                Return _vIsClosing
            End Get
        End Property


        ''' <summary>
        ''' Raised by Dispose; every Handles Me._EDisposing method releases its own helper when it
        ''' runs.
        ''' </summary>
        Friend Event _EDisposing(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Overrides Sub Dispose()
            ' A second Dispose returns at once, so helpers are never torn down twice.
            If IsDisposed Then Exit Sub
            _vIsDisposing = True
            If Debug.Enabled_BaseClass Then WriteLine("... BaseClass Deleting...")
            ' An open shared splash screen is refreshed so it stays responsive while the teardown
            ' runs.
            If SharedClosingSplashScreen IsNot Nothing AndAlso
               Not SharedClosingSplashScreen.IsDisposed Then SharedClosingSplashScreen.UpdateGui()
            ' Helpers are released first, then the parent link is removed, and only then is the
            ' base error class disposed, so IsDisposed turns True last.
            RaiseEvent _EDisposing(Me, System.EventArgs.Empty)
            DoSetClassParentEmpty()
            _vIsDisposing = False
            MyBase.Dispose()
        End Sub


#End Region

        ''' <summary>
        ''' True while this base class stands for a live object: it is not disposed.
        ''' </summary>
        Public ReadOnly Property IsNotNullOrEmpty As Boolean
            Get
                ' Only reflects disposal; an instance without a name or type still counts as not
                ' empty here.
                Return Not IsDisposed
            End Get
        End Property

#Region "IBaseClassEvent"
        ''' <summary>
        ''' Raised after SetClassName or SetClassType gave this class another name or type.
        ''' </summary>
        Public Event ClassNameChanged() Implements IBaseClassEvent.ClassNameChanged
        Public Event ClassTypeChanged() Implements IBaseClassEvent.ClassTypeChanged

        ''' <summary>
        ''' Overridable, so a derived type can react to the change or suppress the event.
        ''' </summary>
        Public Overridable Sub OnClassNameChanged() Implements IBaseClassEvent.OnClassNameChanged
            RaiseEvent ClassNameChanged()
        End Sub

        Public Overridable Sub OnClassTypeChanged() Implements IBaseClassEvent.OnClassTypeChanged
            RaiseEvent ClassTypeChanged()
        End Sub

        ''' <summary>
        ''' The old name is read before the change so the event fires only when the name really
        ''' differs; setting the same name raises nothing.
        ''' </summary>
        Public Overrides Sub SetClassName(ByVal vNewClassName As String)
            Dim oldName As String = ClassName
            MyBase.SetClassName(vNewClassName)
            If ClassName <> oldName Then OnClassNameChanged()
        End Sub

        Protected Friend Overrides Sub SetClassType(ByVal value As System.Type)
            Dim oldType As System.Type = ClassType
            MyBase.SetClassType(value)
            ' Type objects are compared by reference, which identifies the same type, so
            ' ClassTypeChanged is raised only for a different type.
            If ClassType IsNot oldType Then OnClassTypeChanged()
        End Sub
#End Region

#Region "IBaseClass Operator Overloadings"
        ''' <summary>
        ''' Two base classes are equal when both class names and both type names match. When either
        ''' ClassType is Nothing the result is False, even for the same instance.
        ''' </summary>
        Public Shared Operator =(ByVal vBaseClass1 As DALDATORBaseClass, ByVal vBaseClass2 As IBaseClass) As Boolean
            If vBaseClass1 Is Nothing AndAlso vBaseClass2 Is Nothing Then Return True
            If vBaseClass1 Is Nothing OrElse vBaseClass2 Is Nothing Then Return False
            If vBaseClass1.ClassType Is Nothing OrElse vBaseClass2.ClassType Is Nothing Then Return False
            Return vBaseClass1.ClassName = vBaseClass2.ClassName AndAlso vBaseClass1.ClassType.Name = vBaseClass2.ClassType.Name
        End Operator

        Public Shared Operator <>(ByVal vBaseClass1 As DALDATORBaseClass, ByVal vBaseClass2 As IBaseClass) As Boolean
            Return Not vBaseClass1 = vBaseClass2
        End Operator

        ''' <summary>
        ''' A base class is never equal to a Component through this operator, whatever the component
        ''' is.
        ''' </summary>
        Public Shared Operator =(ByVal vBaseClass As DALDATORBaseClass, ByVal vComponent As Component) As Boolean
            Return False
        End Operator

        Public Shared Operator <>(ByVal vBaseClass As DALDATORBaseClass, ByVal vComponent As Component) As Boolean
            Return Not vBaseClass = vComponent
        End Operator


        Public Shared Operator =(ByVal vBaseClass As DALDATORBaseClass, ByVal vErrorImpl As IError) As Boolean
            If vBaseClass Is Nothing OrElse vErrorImpl Is Nothing Then Return False
            ' Object.Equals calls the overridden Equals of the base class, so the result is again
            ' the shared name-based comparison.
            Return Object.Equals(vBaseClass, vErrorImpl)
        End Operator

        Public Shared Operator <>(ByVal vBaseClass As DALDATORBaseClass, ByVal vErrorImpl As IError) As Boolean
            Return Not vBaseClass = vErrorImpl
        End Operator

        Public Shared Operator =(ByVal vBaseClass As DALDATORBaseClass, ByVal vType As Type) As Boolean
            If vBaseClass Is Nothing OrElse vType Is Nothing Then Return False
            ' Compares the runtime type name of the base class object with the given type's name,
            ' not its ClassType.
            Return vBaseClass.GetType.Name = vType.Name
        End Operator

        Public Shared Operator <>(ByVal vBaseClass As DALDATORBaseClass, ByVal vType As Type) As Boolean
            Return Not vBaseClass = vType
        End Operator

        ''' <summary>
        ''' Fills a template in place, for example ClassName "Main", no parent, two children and a
        ''' derived object gives "{Main; Parent=null; 2Childs}". Without a derived object the text
        ''' starts with "DERIVEDCLASS=null; ", and a disposed instance adds " &lt;Is Disposed&gt;"
        ''' after the name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim vReturn As String = "{DerivedClass; ClassName; ClassParent; xChilds}", vClassNameString As String = ClassName
            If String.IsNullOrEmpty(vClassNameString) Then vClassNameString = "ClassName=null"
            ' A parent with a base class is shown by its ClassName, a plain control parent by its
            ' control Name, anything else as Parent=null.
            If GetBaseClass(ClassParent) IsNot Nothing Then
                vReturn = vReturn.Replace("ClassParent", "Parent=" & GetBaseClass(ClassParent).ClassName)
            ElseIf TypeOf ClassParent Is Control Then
                vReturn = vReturn.Replace("ClassParent", "Parent=" & CType(ClassParent, Control).Name)
            Else
                vReturn = vReturn.Replace("ClassParent", "Parent=null")
            End If
            If ClassChilds Is Nothing Then
                vReturn = vReturn.Replace("xChilds", "Childs=null")
            Else
                vReturn = vReturn.Replace("xChilds", String.Concat(ClassChilds.Count, "Childs"))
            End If

            If DerivedClass IsNot Nothing Then
                ' Replacing with Nothing removes the DerivedClass placeholder, so a present
                ' derived object does not appear in the text.
                vReturn = vReturn.Replace("DerivedClass; ", Nothing)
            Else
                Dim vTest As Object = DerivedClass

                If vTest Is Nothing Then
                    vReturn = vReturn.Replace("DerivedClass; ", "DerivedClass".ToUpper & "=null; ")
                Else
                End If
                If vReturn.IndexOf("DerivedClass".ToUpper & "=null; ") = -1 Then
                    vReturn = vReturn.Replace("DerivedClass; ", vTest.GetType.Name & "; ")
                    If Debug.Enabled_BaseClass_DisplayBaseTYPE Then
                    End If
                End If
            End If
            If IsDisposed Then
                ' The name is filled in last, after the other placeholders, so the text around it
                ' is already complete.
                vReturn = vReturn.Replace("ClassName; ", vClassNameString & " <Is Disposed>; ")
            Else
                vReturn = vReturn.Replace("ClassName; ", vClassNameString & "; ")
            End If

            Return vReturn
        End Function

#End Region


    End Class
End Namespace
