' Coordinates three monitored collections (connected USB devices, driver packages available for
' setup, and installed driver packages) with two wrappers that run external device and driver
' tools, and presents them as one manager object. A refresh rereads each collection in turn, then
' its properties and notifications, caches state and raises the refreshed event. A content change
' reported by a collection either queues a background refresh or, while a refresh runs or is
' blocked, marks a follow-up refresh as pending. User messages are raised as an event, answered
' automatically during a solution search unless forced, and kept responsive on foreground threads
' by pumping window messages. Switching the operating mode saves the monitoring flag on entering
' driver-installer mode and restores it on return.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UserNotify
Imports DALDATOR.Core.Common.DeviceManager.Notify

Namespace Classes
    ''' <summary>
    ''' FAZIT CLASS
    ''' </summary>
    <DebuggerDisplay("{ToString}")> _
    Partial Public Class DeviceManager
        Inherits T
        Implements IDeviceManager

        ''' <summary>
        ''' Replaced only through SetLanguage, which raises the language event when the reference
        ''' differs; Dispose sets it to Nothing.
        ''' </summary>
        Private _language As ILanguage
        ''' <summary>
        ''' Backing value for OpMode; the setter runs its side effects only when the value actually
        ''' changes.
        ''' </summary>
        Private _opMode As DeviceManagerOpMode
        ''' <summary>
        ''' Set when monitored content changes during a refresh or while refresh is blocked; Refresh
        ''' clears it and runs once more after finishing.
        ''' </summary>
        Private _refreshRequired As Boolean
        ''' <summary>
        ''' Notifications owned by a single setup driver package; AddUserNotify appends here and
        ''' marks the setup collection to reload its items on the next refresh.
        ''' </summary>
        Friend _userNotifyList_DRV__setup As List(Of IUserNotify)
        ''' <summary>
        ''' Notifications owned by a single installed driver package; filled by AddUserNotify, which
        ''' also marks the installed collection for an item reload.
        ''' </summary>
        Friend _userNotifyList_DRV__installed As List(Of IUserNotify)
        ''' <summary>
        ''' Notifications owned by one USB device or one of its per-field owners (USB_ID, USB_DRIVER
        ''' and so on); filled by AddUserNotify.
        ''' </summary>
        Friend _userNotifyList_USB As List(Of IUserNotify)

#Region "LANGUAGE"
        ''' <summary>
        ''' Re-raises the language event with the current language even when nothing changed, so
        ''' listeners can apply the texts again.
        ''' </summary>
        <DebuggerNonUserCode> _
        Public Sub PerformLanguageChanged() Implements ILanguageProperty.PerformLanguageChanged
            Me.OnLanguageChanged(New LanguageChangedEventArgs(Me.Language))
        End Sub

        Public Sub SetLanguage(ByVal value As ILanguage) Implements ILanguageProperty.SetLanguage
            ' Compares references: assigning the same object again raises nothing, while assigning
            ' Nothing after a language was set raises the event with Nothing.
            If _language IsNot value Then
                _language = value
                Me.OnLanguageChanged(New LanguageChangedEventArgs(value))
            End If
        End Sub

        <DebuggerNonUserCode> _
        Protected Overridable Sub OnLanguageChanged(ByVal e As LanguageChangedEventArgs)
            RaiseEvent _LanguageChanged(Me, e)
        End Sub

        Public Event _LanguageChanged As ILanguageProperty._LanguageChangedEventHandler Implements ILanguageProperty._LanguageChanged

        Public ReadOnly Property Language() As ILanguage Implements ILanguageProperty.Language
            <DebuggerNonUserCode> _
            Get
                Return _language
            End Get
        End Property
#End Region


#Region "DEVICEMANAGER"
        Protected Overridable Sub OnOpModeChanged(ByVal e As System.EventArgs)
            RaiseEvent _OpModeChanged(Me, e)
        End Sub
        Public Event _OpModeChanged As IDeviceManager._OpModeChangedEventHandler Implements IDeviceManager._OpModeChanged

        ''' <summary>
        ''' Internal setter: it first sets the shared flag _setOpModeToDeviceManagerOnFinished on
        ''' the installer notify window, then applies the mode through OpMode so the same save and
        ''' restore logic runs.
        ''' </summary>
        Friend Overridable Property innerOpMode__4DeviceManager() As DeviceManagerOpMode Implements IDeviceManager.innerOpMode__4DeviceManager
            Get
                Return Me.OpMode
            End Get
            Set(ByVal value As DeviceManagerOpMode)
                DeviceManagerNotifyWindow__drvInstaller._setOpModeToDeviceManagerOnFinished = True
                Me.OpMode = value
            End Set
        End Property

        Public Overridable Property OpMode() As DeviceManagerOpMode Implements IDeviceManager.OpMode
            Get
                Return _opMode
            End Get
            Set(ByVal value As DeviceManagerOpMode)
                ' Repeated assignment of the current mode does nothing: no event, no refresh and
                ' no change to the saved monitoring state.
                If _opMode <> value Then
                    _opMode = value
                    Select Case value
                        Case DeviceManagerOpMode.DeviceManager
                            ' Empty or Nothing means no earlier switch into installer mode stored
                            ' a value, so the monitoring state is left as it is.
                            If Not String.IsNullOrEmpty(__monitorBackup) Then
                                Me.Monitored = Boolean.Parse(__monitorBackup)
                            End If
                            ' Returning to manager mode queues a background rescan plus refresh;
                            ' that background work returns early if a refresh is already blocked.
                            Me.RefreshAsyncByBlockingIfNotBlockedAndSecured(True)
                        Case DeviceManagerOpMode.drvInstaller
                            ' Stores Monitored as "True" or "False", which Boolean.Parse reads
                            ' back, then stops monitoring so collection changes during
                            ' installation trigger no refreshes.
                            __monitorBackup = Me.Monitored.ToString
                            Me.Monitored = False
                    End Select
                    ' Raised after either branch's side effects, and also for modes the Select
                    ' does not list.
                    Me.OnOpModeChanged(System.EventArgs.Empty)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Text form of Monitored captured when entering installer mode; Nothing until the first
        ''' such switch.
        ''' </summary>
        Dim __monitorBackup As String

        ''' <summary>
        ''' True only while a ForceShowMessage call is inside its Try block; OnShowMessageRequired
        ''' reads it to skip the automatic answers used during a solution search.
        ''' </summary>
        Private _forceShowMessage As Boolean
        Public Overridable Function ForceShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle) As System.Windows.Forms.DialogResult Implements IDeviceManager.ForceShowMessage
            ' The Finally resets the flag even if the handler throws, so a failed forced message
            ' does not force later ones.
            Try
                _forceShowMessage = True
                Return Me.ShowMessage(message:=message, style:=style)
            Finally
                _forceShowMessage = False
            End Try
        End Function

        ''' <summary>
        ''' Same forcing as the two-argument overload, with the button set and default button chosen
        ''' by the caller.
        ''' </summary>
        Public Overridable Function ForceShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult Implements IDeviceManager.ForceShowMessage
            Try
                _forceShowMessage = True
                Return Me.ShowMessage(message:=message, style:=style, buttons:=buttons, defaultButton:=defaultButton)
            Finally
                _forceShowMessage = False
            End Try
        End Function

        Public Overridable Function ShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle) As System.Windows.Forms.DialogResult Implements IDeviceManager.ShowMessage
            ' Maps one exact MsgBoxStyle value to an icon and button set; combined flags such as
            ' YesNo Or Critical, and AbortRetryIgnore, match no case and reach Case Else.
            Select Case style
                ' OkOnly and the plain icon styles keep their own style and get a single OK
                ' button.
                Case MsgBoxStyle.OkOnly _
                    , MsgBoxStyle.Critical _
                    , MsgBoxStyle.Exclamation _
                    , MsgBoxStyle.Information
                    Return Me.ShowMessage( _
                        message:=message, _
                        style:=style, _
                        buttons:=MessageBoxButtons.OK, _
                        defaultButton:=MessageBoxDefaultButton.Button1)
                ' YesNo and Question both become Question style with Yes/No buttons, so handlers
                ' see Question and never YesNo.
                Case MsgBoxStyle.YesNo _
                    , MsgBoxStyle.Question
                    Return Me.ShowMessage( _
                        message:=message, _
                        style:=MsgBoxStyle.Question, _
                        buttons:=MessageBoxButtons.YesNo, _
                        defaultButton:=MessageBoxDefaultButton.Button1)
                Case MsgBoxStyle.YesNoCancel
                    Return Me.ShowMessage( _
                        message:=message, _
                        style:=MsgBoxStyle.Question, _
                        buttons:=MessageBoxButtons.YesNoCancel, _
                        defaultButton:=MessageBoxDefaultButton.Button1)
                ' OkCancel is shown with the Information style, not Question like the other
                ' two-choice sets.
                Case MsgBoxStyle.OkCancel
                    Return Me.ShowMessage( _
                        message:=message, _
                        style:=MsgBoxStyle.Information, _
                        buttons:=MessageBoxButtons.OKCancel, _
                        defaultButton:=MessageBoxDefaultButton.Button1)
                Case MsgBoxStyle.RetryCancel
                    Return Me.ShowMessage( _
                        message:=message, _
                        style:=MsgBoxStyle.Question, _
                        buttons:=MessageBoxButtons.RetryCancel, _
                        defaultButton:=MessageBoxDefaultButton.Button1)
                Case Else
                    ' Passes the type and method name to ThrowNotImplementedException for any
                    ' unmapped style.
                    Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(String.Format("{0}.{1}", Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name))
            End Select
        End Function

        Public Overridable Function ShowMessage(ByVal message As String, ByVal style As Microsoft.VisualBasic.MsgBoxStyle, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult Implements IDeviceManager.ShowMessage
            ' All four-argument messages go through QueueOnShowMessageRequired, which picks the
            ' thread the handler runs on; the result is whatever the handler stored in the event
            ' args.
            Return Me.QueueOnShowMessageRequired(New ShowMessageRequiredEventArgs( _
                                                 message, _
                                                 style, _
                                                 buttons, _
                                                 defaultButton))
        End Function

        Public Overridable Sub ShowException(ByVal ex As System.Exception) Implements IDeviceManager.ShowException
            ' Exceptions take the same route; the dialog result is discarded.
            Me.QueueOnShowMessageRequired(New ShowMessageRequiredEventArgs(ex))
        End Sub

        Private Function QueueOnShowMessageRequired(ByVal e As ShowMessageRequiredEventArgs) As System.Windows.Forms.DialogResult
            ' Background and pool threads call the handler directly and block until it answers.
            If System.Threading.Thread.CurrentThread.IsBackground _
            OrElse System.Threading.Thread.CurrentThread.IsThreadPoolThread Then
                Return Me.OnShowMessageRequired(e)
            Else
                ' On a foreground thread the handler runs on a pool thread (the message panel
                ' waits there for its button), while this thread keeps its window messages going
                ' until the answer is in. A forcing caller's flag stays set until then.
                Dim answered As New System.Threading.ManualResetEvent(False)
                ' Written by the pool thread before answered.Set and read only after WaitOne has
                ' seen that signal, so the value is complete when returned.
                Dim result As System.Windows.Forms.DialogResult
                System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                                  result = Me.OnShowMessageRequired(e)
                                                                  answered.Set()
                                                              End Sub)
                ' Polls every 10 ms; between polls DoEvents processes this thread's pending window
                ' messages, so other message handlers of this thread can run inside the loop.
                Do Until answered.WaitOne(10)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                Return result
            End If
        End Function

        ''' <summary>
        ''' Unless forced, a running solution search answers without raising the event: OK with
        ''' Information gives OK, OK with another style gives None, OKCancel gives OK, RetryCancel
        ''' gives Retry, YesNo and YesNoCancel give Yes. Example: ShowMessage(text,
        ''' MsgBoxStyle.YesNo) during a search maps to Question/YesNo and returns Yes with nothing
        ''' shown. Button sets not listed fall through to the event.
        ''' </summary>
        Protected Overridable Function OnShowMessageRequired(ByVal e As ShowMessageRequiredEventArgs) As System.Windows.Forms.DialogResult
            If Not (_forceShowMessage) Then
                If Me.IsBusyFindSolution Then
                    Select Case e.Buttons
                        Case MessageBoxButtons.OK
                            Select Case e.Style
                                Case MsgBoxStyle.Information
                                    Return DialogResult.OK
                                Case Else
                                    Return DialogResult.None
                            End Select
                        Case MessageBoxButtons.OKCancel
                            Return DialogResult.OK
                        Case MessageBoxButtons.RetryCancel
                            Return DialogResult.Retry
                        Case MessageBoxButtons.YesNo
                            Return DialogResult.Yes
                        Case MessageBoxButtons.YesNoCancel
                            Return DialogResult.Yes
                    End Select
                End If
            End If
            ' A handler shows the message and stores the answer in e.DialogResult; with no handler
            ' attached, whatever value the args already hold is returned.
            RaiseEvent _ShowMessageRequired(Me, e)
            Return e.DialogResult
        End Function

        Public Event _ShowMessageRequired As IDeviceManager._ShowMessageRequiredEventHandler Implements IDeviceManager._ShowMessageRequired

        ''' <summary>
        ''' Returns False without refreshing while blocked; otherwise the result of Refresh, True
        ''' when any collection changed.
        ''' </summary>
        Public Overridable Function RefreshIfNotBlocked() As Boolean Implements IDeviceManager.RefreshIfNotBlocked
            If Me.RefreshBlocked Then
                Return False
            Else
                Return Me.Refresh
            End If
        End Function

        ''' <summary>
        ''' Blocks other refreshes for the length of this call, so async requests return early and
        ''' monitored changes are deferred; the Finally sets RefreshBlocked back to False on exit,
        ''' whatever its value was before the call.
        ''' </summary>
        Public Overridable Function RefreshByBlocking() As Boolean Implements IDeviceManager.RefreshByBlocking
            Try
                Me.RefreshBlocked = True
                Return Me.Refresh()
            Finally
                Me.RefreshBlocked = False
            End Try
        End Function

        Public Overridable Sub RefreshAsyncByBlockingIfNotBlockedAndSecured(ByVal rescan As Boolean) Implements IDeviceManager.RefreshAsyncByBlockingIfNotBlockedAndSecured
            ' Returns immediately; the work runs on a pool thread, which is what lets Refresh
            ' record it as the worker thread through setStateThread__start.
            System.Threading.ThreadPool.QueueUserWorkItem(Sub() Me.RefreshAsyncByBlockingIfNotBlockedAndSecuredMethod(rescan))
        End Sub
        Private Sub RefreshAsyncByBlockingIfNotBlockedAndSecuredMethod(ByVal rescan As Boolean)
            Try
                ' Check and set happen under one lock, so of two queued requests only one passes;
                ' the other returns at once and its rescan request is dropped.
                SyncLock _refreshBlockedLock
                    If Me.RefreshBlocked Then
                        Return
                    End If
                    Me.RefreshBlocked = True
                End SyncLock
                ' Asks the device tool wrapper to rescan the hardware before the collections are
                ' reread.
                If rescan Then
                    Me.Rescan()
                End If
                Me.Refresh()
                ' Reached only without an exception; the Catch unblocks otherwise.
                Me.RefreshBlocked = False
            Catch ex As System.Exception
                ' Close aborts the recorded worker thread; that abort ends here without showing
                ' any message.
                If TypeOf ex Is System.Threading.ThreadAbortException Then
                    Return
                End If
                Me.RefreshBlocked = False
                ' In this class DeviceManager returns Me, so errors normally go through
                ' ShowException and the message event rather than MsgBox.
                If Me.DeviceManager Is Nothing Then
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                Else
                    Me.DeviceManager.ShowException(ex)
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Rereads setup packages, installed packages and USB devices in that order, then
        ''' properties and notifications, and returns True if any collection reported a change.
        ''' </summary>
        Public Overrides Function Refresh() As Boolean Implements IDeviceManager.Refresh
            ' Designer hosts never touch devices.
            If Common.DeviceManager.Properties.DeviceManger.IsDesignMode Then
                Return False
            End If
            ' Reentrant calls, for example from OnProcessCompleted while a refresh runs, return
            ' False at once.
            If _isBusy__refreshing Then
                Return False
            End If
            _isBusy__refreshing = True

            ' Constant id that setStateThread__end compares, so the thread record is cleared only
            ' for a matching refresh id.
            Dim idThread = "devicemanager__refresh"
            ' Records whether the success path already cleared the busy flag and thread record, so
            ' the Finally does not clear them a second time.
            Dim released As Boolean = False
            Me.setStateThread__start(idThread)
            Try
                ' A disposed manager or any missing collection (Dispose sets them to Nothing) ends
                ' with False; the Finally still clears the busy state.
                If Me.IsDisposed Then
                    Return False
                ElseIf Me.DriverPackages__setup Is Nothing Then
                    Return False
                ElseIf Me.DriverPackages__installed Is Nothing Then
                    Return False
                ElseIf Me.USBs Is Nothing Then
                    Return False
                Else
                    ' Each result is stored separately rather than in one OrElse chain, so all
                    ' three collections refresh even when an earlier one already changed.
                    Dim setupChanged As Boolean = Me.DriverPackages__setup.Refresh
                    Dim installedChanged As Boolean = Me.DriverPackages__installed.Refresh
                    Dim usbsChanged As Boolean = Me.USBs.Refresh
                    Dim anyChanged = setupChanged OrElse installedChanged OrElse usbsChanged
                    ' Properties of all collections are refreshed before any notifications.
                    Call Me.RefreshProperties()
                    Call Me.RefreshNotifies()
                    ' Busy flag and thread record are released before the cache and event, so a
                    ' Refreshed handler or the follow-up below can start a new Refresh.
                    _isBusy__refreshing = False
                    Me.setStateThread__end(idThread)
                    released = True
                    Me.setStateCache()
                    Me.OnRefreshed(System.EventArgs.Empty)
                    ' A change arrived while this refresh ran: the flag is cleared first, then one
                    ' more refresh runs and its result is combined with Or. Example: no change in
                    ' this pass, a new USB device in the follow-up, result True. A change during
                    ' the follow-up sets the flag again and triggers another pass.
                    If _refreshRequired Then
                        _refreshRequired = False
                        anyChanged = anyChanged Or Me.Refresh
                    End If
                    Return anyChanged
                End If
            Finally
                If Not released Then
                    _isBusy__refreshing = False
                    Me.setStateThread__end(idThread)
                End If
            End Try
        End Function
        ''' <summary>
        ''' The busy flag marks the span of this call for code that reads
        ''' _isBusy__refreshingProperties; collections refresh first, the base last.
        ''' </summary>
        Protected Friend Overrides Sub RefreshProperties()
            Try
                _isBusy__refreshingProperties = True
                Me.DriverPackages__setup.RefreshProperties()
                Me.DriverPackages__installed.RefreshProperties()
                Me.USBs.RefreshProperties()
                MyBase.RefreshProperties()
            Finally
                _isBusy__refreshingProperties = False
            End Try
        End Sub
        ''' <summary>
        ''' Or instead of OrElse refreshes every collection's notifications object and the base; the
        ''' result is True if any call returned True.
        ''' </summary>
        Protected Friend Overrides Function RefreshNotifies() As Boolean
            Try
                _isBusy__refreshingNotifies = True
                Return _
                    Me.DriverPackages__setup.RefreshNotificationsObject() Or _
                    Me.DriverPackages__installed.RefreshNotificationsObject() Or _
                    Me.USBs.RefreshNotificationsObject() Or _
                    MyBase.RefreshNotifies
            Finally
                _isBusy__refreshingNotifies = False
            End Try
        End Function
        ''' <summary>
        ''' ByRef accumulator: the base sets it first, then each collection's notifies are added, Or
        ''' again evaluating every call.
        ''' </summary>
        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
            previousNotifyFound = previousNotifyFound _
                Or Me.addNotifies__fromTCollection(Me.DriverPackages__setup) _
                Or Me.addNotifies__fromTCollection(Me.DriverPackages__installed) _
                Or Me.addNotifies__fromTCollection(Me.USBs)
        End Sub
        ''' <summary>
        ''' Marks all three collections to reload their items, then refreshes now unless blocked; if
        ''' blocked, the marks stay for the next refresh.
        ''' </summary>
        Public Overridable Sub RefreshNewItems() Implements IDeviceManager.RefreshNewItems
            Call Me.ForceItemsRefreshByNextDeviceManagerRefresh()
            Me.RefreshIfNotBlocked()
        End Sub
        ''' <summary>
        ''' Needs the concrete collection types created in the constructor; called after every
        ''' refresh that reaches the end of its success path.
        ''' </summary>
        Private Sub setStateCache()
            CType(Me.DriverPackages__setup, DriverPackageCollection).setStateCache()
            CType(Me.DriverPackages__installed, DriverPackageCollection).setStateCache()
            CType(Me.USBs, UsbCollection).setStateCache()
        End Sub

        ''' <summary>
        ''' Receives change notifications from all three collections through their WithEvents
        ''' fields.
        ''' </summary>
        Protected Overridable Sub OnMonitoredContentChanged(ByVal sender As Object, _
                                                      ByVal e As MonitorContentChangedEventArgs) _
                                                      Handles _usbs._MonitoredContentChanged, _
                                                      _driverPackages__setup._MonitoredContentChanged, _
                                                      _driverPackages__installed._MonitoredContentChanged
            ' While blocked or refreshing, the change is only recorded for Refresh to pick up at
            ' its end; otherwise a trace line is written and a background refresh without rescan
            ' is queued. The event is forwarded in both cases.
            If Me.RefreshBlocked _
            OrElse _isBusy__refreshing Then
                _refreshRequired = True
            Else
                Common.DeviceManager.Functions.DeviceManger.WriteLine( _
                    Common.DeviceManager.Functions.DeviceManger.StudySubject.Information, _
                    String.Format("Überwachtung geändert    >>{0}   {1}", _
                                  TypeName(e.Sender), _
                                  e.Source.ToString))
                Call Me.RefreshAsyncByBlockingIfNotBlockedAndSecured(False)
            End If
            RaiseEvent _MonitoredContentChanged(Me, e)
        End Sub

        Public Overrides Function FindSolution() As FindSolutionResult
            ' The same identifier text, built from type name and hash code, goes into both the
            ' begin and the end event args.
            Dim ids As String = String.Format(Common.DeviceManager.Strings.DeviceManger.FindSolution__0__1, _
                                              TypeName(Me), _
                                              Me.GetHashCode)
            Try
                With Me.OnFindSolutionBegin(Me, New TFindSolutionEventArgs(Me, ids))
                    ' A cancel from the begin event stops before any rescan or search.
                    If .Cancel Then
                        Return FindSolutionResult.Cancel
                    End If
                End With
                Me.Rescan()
                If MyBase.FindSolution = FindSolutionResult.Cancel Then
                    Return FindSolutionResult.Cancel
                End If
                ' Collection searches run in the order setup, installed, USB; AndAlso skips the
                ' remaining ones once one returns Cancel.
                Return -1 _
                    AndAlso Not (Me.DriverPackages__setup.NotificationsObject.FindSolution = FindSolutionResult.Cancel) _
                    AndAlso Not (Me.DriverPackages__installed.NotificationsObject.FindSolution = FindSolutionResult.Cancel) _
                    AndAlso Not (Me.USBs.NotificationsObject.FindSolution = FindSolutionResult.Cancel)
            Finally
                ' Raised from the Finally, so it also follows a cancelled begin, an early return
                ' or an exception.
                Me.OnFindSolutionEnd(Me, New TFindSolutionEventArgs(Me, ids))
            End Try
        End Function
        ''' <summary>
        ''' Also handles the three collections' begin events; Me replaces the sender for the base,
        ''' and the same args object is returned so the caller can read Cancel.
        ''' </summary>
        Protected Overrides Function OnFindSolutionBegin(ByVal sender As Object, ByVal e As TFindSolutionEventArgs) As System.ComponentModel.CancelEventArgs _
            Handles _usbs._FindSolutionBegin, _driverPackages__setup._FindSolutionBegin, _driverPackages__installed._FindSolutionBegin
            MyBase.OnFindSolutionBegin(Me, e)
            Return e
        End Function
        ''' <summary>
        ''' Also handles the collections' end events and passes them on to the base with Me as
        ''' sender.
        ''' </summary>
        Protected Overrides Sub OnFindSolutionEnd(ByVal sender As Object, ByVal e As TFindSolutionEventArgs) _
            Handles _usbs._FindSolutionEnd, _driverPackages__setup._FindSolutionEnd, _driverPackages__installed._FindSolutionEnd
            MyBase.OnFindSolutionEnd(Me, e)
        End Sub
        ''' <summary>
        ''' True as soon as the base or any collection's notifications object needs a search,
        ''' checked in the order base, setup, installed, USB.
        ''' </summary>
        Public Overrides ReadOnly Property FindSolutionRequired() As Boolean
            Get
                If MyBase.FindSolutionRequired Then
                    Return True
                ElseIf Me.DriverPackages__setup.NotificationsObject.FindSolutionRequired Then
                    Return True
                ElseIf Me.DriverPackages__installed.NotificationsObject.FindSolutionRequired Then
                    Return True
                ElseIf Me.USBs.NotificationsObject.FindSolutionRequired Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Initial load: queues a rescan and refresh on a pool thread and returns at once.
        ''' </summary>
        Public Overridable Sub Start() Implements IDeviceManager.Start
            Me.RefreshAsyncByBlockingIfNotBlockedAndSecured(True)
        End Sub
        ''' <summary>
        ''' Refuses to close while any USB device shows its test program; otherwise aborts the
        ''' thread recorded as running a refresh, stops monitoring, raises Closed and returns True.
        ''' </summary>
        Public Overridable Function Close() As Boolean Implements IDeviceManager.Close
            If Me.TestProgramShown Then
                Return False
            Else
                If _thread__DM IsNot Nothing Then
                    _thread__DM.Abort()
                End If
                Me.Monitored = False
                Me.OnClosed(System.EventArgs.Empty)
                Return True
            End If
        End Function

        Public ReadOnly Property TestProgramShown() As Boolean Implements IDeviceManager.TestProgramShown
            Get
                For Each usb As IUSB In Me.USBs
                    If usb.TestProgramShown Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Records which background thread currently runs a refresh; at most one thread is recorded
        ''' at a time.
        ''' </summary>
        Dim _thread__DM As System.Threading.Thread
        Dim _id As String
        ''' <summary>
        ''' The first caller wins, so later calls change nothing while a thread is recorded.
        ''' Foreground threads are never recorded, so Close never aborts the UI thread.
        ''' </summary>
        Friend Sub setStateThread__start(ByVal id As String)
            If _thread__DM IsNot Nothing Then
                Return
            End If
            If System.Threading.Thread.CurrentThread.IsBackground _
            OrElse System.Threading.Thread.CurrentThread.IsThreadPoolThread Then
                _id = id
                _thread__DM = System.Threading.Thread.CurrentThread
            End If
        End Sub
        ''' <summary>
        ''' Clears the record when nothing is recorded or the id matches; a different id leaves it
        ''' in place.
        ''' </summary>
        Friend Sub setStateThread__end(ByVal id As String)
            If (_thread__DM Is Nothing) _
            OrElse _id = id Then
                _thread__DM = Nothing
            End If
        End Sub
#End Region


#Region "AddSupportedUserNotify"

        ''' <summary>
        ''' Provides a list of notify managed by DeviceManager
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As IUserNotify()
            ' Manager-level notifications for admin rights, a pending reboot and a busy Windows
            ' Update installer, matching the three properties near the end of the class.
            Return New IUserNotify() { _
                New Common.DeviceManager.Notify.DeviceManager.DeviceManager.AdminRightsRequired, _
                New Common.DeviceManager.Notify.DeviceManager.DeviceManager.RebootRequired, _
                New Common.DeviceManager.Notify.DeviceManager.DeviceManager.WindowsupdateInstallerBusy}
        End Function

        ''' <summary>
        ''' Obj is ignored; the info screen always shows this manager.
        ''' </summary>
        Protected Overrides Function createInfoScreen(ByVal Obj As Object) As TInfoScreen
            Return New FazitInfoScreen(Me)
        End Function

        ''' <summary>
        ''' Adds unsupported UserNotify to the object by it's owner type
        ''' </summary>
        Public Overrides Function AddUserNotify(ByVal ParamArray userNotifyArray() As IUserNotify) As Boolean
            ' A Nothing array throws ArgumentNullException with the method signature as its text;
            ' an empty array adds nothing and returns True.
            If userNotifyArray Is Nothing Then
                Throw New ArgumentNullException _
                    (String.Format("{0}.{1}(ByVal notify As IUserNotify)", Me.GetType.Name, Reflection.MethodBase.GetCurrentMethod.Name))
            End If
            For Each notify As IUserNotify In userNotifyArray
                Dim obj As T = Nothing
                ' The owner decides the target. Fazit and collection-level owners go to the
                ' matching object's supported notifications, and single-item owners go to the
                ' manager's lists while their collection is marked for an item reload. Example:
                ' Owner = USB_ID appends to _userNotifyList_USB and marks the USB items for the
                ' next refresh.
                Select Case notify.Owner
                    Case TNotifyOwner.Fazit : obj = Me
                    Case TNotifyOwner.DRVs__setup : obj = Me.DriverPackages__setup.NotificationsObject
                    Case TNotifyOwner.DRV__setup : Me._userNotifyList_DRV__setup.Add(notify) : Me.DriverPackages__setup.ForceItemsRefreshByNextDeviceManagerRefresh()
                    Case TNotifyOwner.DRVs__inst : obj = Me.DriverPackages__installed.NotificationsObject
                    Case TNotifyOwner.DRV__inst : Me._userNotifyList_DRV__installed.Add(notify) : Me.DriverPackages__installed.ForceItemsRefreshByNextDeviceManagerRefresh()
                    Case TNotifyOwner.USBs : obj = Me.USBs.NotificationsObject
                    Case TNotifyOwner.USB, _
                            TNotifyOwner.USB_DeviceDesc, _
                            TNotifyOwner.USB_HARDWARE, _
                            TNotifyOwner.USB_hwProvider, _
                            TNotifyOwner.USB_ID, _
                            TNotifyOwner.USB_Param1, _
                            TNotifyOwner.USB_Param2, _
                            TNotifyOwner.USB_Param3, _
                            TNotifyOwner.USB_DRIVER, _
                            TNotifyOwner.USB_infx
                        _userNotifyList_USB.Add(notify) : Me.USBs.ForceItemsRefreshByNextDeviceManagerRefresh()
                    ' Any other owner is passed to ThrowNotImplementedException with the type,
                    ' method and owner name.
                    Case Else : Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(String.Format("{0}.{1}({2})", _
                                                                                                                      Me.GetType.Name, _
                                                                                                                      Reflection.MethodBase.GetCurrentMethod.Name, _
                                                                                                                      notify.Owner.ToString))
                End Select
                ' obj stays Nothing for single-item owners, so they are added to no object's
                ' supported array.
                If obj IsNot Nothing Then
                    obj.addSupportedNotifyArray(New IUserNotify() {notify})
                End If
            Next
            Return True
        End Function

#End Region


        ''' <summary>
        ''' Debug text listing counts of setup packages, installed packages and their templates, USB
        ''' devices and USB templates, then the base text. Example after construction:
        ''' "DeviceManager (2)DRV__setup+(1)DRV__inst+(4)Tmpl, (3)USB+(4)Tmpl :: ..." with four
        ''' templates from the constructor.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0} ({1})DRV__setup+({2})DRV__inst+({3})Tmpl, ({4})USB+({5})Tmpl :: {6}", _
                                 Me.GetType.Name, _
                                 CType(Me.DriverPackages__setup, IDriverPackageCollection).Count, _
                                 CType(Me.DriverPackages__installed, IDriverPackageCollection).Count, _
                                 CType(Me.DriverPackages__installed, ITCollection(Of IDriverPackage)).Templates.Count, _
                                 CType(Me.USBs, System.Collections.ICollection).Count, _
                                 CType(Me.USBs, ITCollection(Of IUSB)).Templates.Count, _
                                 MyBase.ToString)
        End Function


#Region ".CTOR"
        ''' <summary>
        ''' creates the manager object
        ''' </summary>
        Public Sub New(ByVal invokableControl As Windows.Forms.Control)
            ' No owner is passed to the base; the manager is its own DeviceManager, set a few
            ' lines below.
            MyBase.New(Nothing)
            _userNotifyList_DRV__setup = New List(Of IUserNotify)
            _userNotifyList_DRV__installed = New List(Of IUserNotify)
            _userNotifyList_USB = New List(Of IUserNotify)
            _devcon = New ExeDevconWrapper(Me)
            _dpinst = New ExeDPInstWrapper(Me)
            _usbs = New UsbCollection(Me)
            _driverPackages__setup = New DriverPackageCollection__setup(Me)
            _driverPackages__installed = New DriverPackageCollection__installed(Me)
            ' Must follow the creation of the installed collection, whose progress object it
            ' captures.
            _instDriverPackages_progress = _driverPackages__installed.Progress
            Me._deviceManager = Me
            Me.createAndSetToolContextMenuNEW()
            Me.createAndAddSupportedNotifyArrayNEW()
            ' A Nothing control throws NullReferenceException, a disposed one
            ' ObjectDisposedException.
            If invokableControl Is Nothing Then
                Throw New NullReferenceException
            ElseIf invokableControl.IsDisposed Then
                Throw New ObjectDisposedException("tabControl")
            End If

            _invokableControl = invokableControl

            ' Each call adds one USB template and one driver package template, the same package
            ' instance going to both package collections. FtdiUsb appears twice, with two
            ' different packages, so each template list ends with four entries.
            Me.addTemplate(New FtdiUsb, New FtdiDriverPackage)
            Me.addTemplate(New ProlificUsb, New ProlificDriverPackage)
            Me.addTemplate(New TisUsb, New TisDriverPackage)
            Me.addTemplate(New FtdiUsb, New BelrilorDriverPackage)


            ' Monitoring is switched on after the templates exist. The mode is then set to manager
            ' mode, which, if it differs from the current value, also queues the first rescan and
            ' refresh.
            Me._isEmpty = False
            Me.Monitored = True
            Me.OpMode = DeviceManagerOpMode.DeviceManager
        End Sub

        ''' <summary>
        ''' One shared package instance serves both package collections; overrides can add more
        ''' pairs.
        ''' </summary>
        Protected Overridable Sub addTemplate(ByVal usbTemplate As IUSB, ByVal driverPackageTemplate As IDriverPackage)
            CType(Me.USBs, ITCollection(Of IUSB)).Templates.Add(usbTemplate)
            CType(Me.DriverPackages__installed, ITCollection(Of IDriverPackage)).Templates.Add(driverPackageTemplate)
            CType(Me.DriverPackages__setup, ITCollection(Of IDriverPackage)).Templates.Add(driverPackageTemplate)
        End Sub
#End Region


#Region "IDisposable"
        Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
            Return New ToolContextMenuDeviceManager__Fazit(Me)
        End Function
        ''' <summary>
        ''' Base dispose first, then the collections and tool wrappers; nulling the fields
        ''' afterwards makes Refresh, Installed and IsBusy take their early-return branches.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            Call ObjectEx.Dispose(Me._usbs)
            Call ObjectEx.Dispose(Me._driverPackages__installed)
            Call ObjectEx.Dispose(Me._driverPackages__setup)

            Call ObjectEx.Dispose(Me._devcon)
            Call ObjectEx.Dispose(Me._dpinst)

            ' Goes through the property, whose cast accepts Nothing; assigning Nothing to the
            ' WithEvents fields also detaches their Handles clauses.
            Me.USBs = Nothing
            Me._driverPackages__installed = Nothing
            Me._driverPackages__setup = Nothing
            Me._instDriverPackages_progress = Nothing
            Me._devcon = Nothing
            Me._dpinst = Nothing
            Me._language = Nothing
        End Sub
        ''' <summary>
        ''' Marks all three collections; the marks take effect in the next Refresh.
        ''' </summary>
        Public Overridable Sub ForceItemsRefreshByNextDeviceManagerRefresh() Implements IDeviceManager.ForceItemsRefreshByNextDeviceManagerRefresh
            Me.DriverPackages__setup.ForceItemsRefreshByNextDeviceManagerRefresh()
            Me.DriverPackages__installed.ForceItemsRefreshByNextDeviceManagerRefresh()
            Me.USBs.ForceItemsRefreshByNextDeviceManagerRefresh()
        End Sub
#End Region


#Region "PROCESSES"
        Public Overridable Sub [Exit]() Implements IDeviceManager.Exit
            ' Only raises ExitRequired; the handler decides how the application ends.
            Call Me.OnExitRequired(System.EventArgs.Empty)
        End Sub

        Public Overridable Sub Reboot() Implements IDeviceManager.Reboot
            Me.Exit()
            ' Starts a Windows restart with no delay and does not wait for the process.
            Call Shell("shutdown -r -t 0", AppWinStyle.MinimizedFocus, False)
        End Sub

        ''' <summary>
        ''' Throws when no device tool wrapper is set; otherwise returns the tool's response.
        ''' </summary>
        Public Overridable Function Rescan() As ExeResponse Implements IDeviceManager.Rescan
            If Me.Devcon Is Nothing Then
                Throw New ExNullParamException("DeviceManager.Devcon")
            Else
                Return Me.Devcon.Rescan
            End If
        End Function

        ''' <summary>
        ''' Removes USB devices first; a failure returns that response and skips package removal,
        ''' otherwise the package removal response is returned.
        ''' </summary>
        Public Overridable Function CleanUp() As ExeResponse Implements IDeviceManager.CleanUp
            Dim response As ExeResponse = Me.USBs.DevconRemove()
            If Not (response.IsSuccess) Then
                Return response
            Else
                response = Me.DriverPackages__installed.DPInstRemoveDriverPackages()
                Dim flag As Boolean = response.IsSuccess
                Return response
            End If
        End Function

        Protected Overridable Sub OnProcessStarting(ByVal sender As Object, e As ExeWrapperProcessStartingEventArgs) _
            Handles _devcon._ProcessStarting, _dpinst._ProcessStarting
            ' Forwards start events from both tool wrappers with Me as sender.
            RaiseEvent _ProcessStarting(Me, e)
        End Sub
        Public Event _ProcessStarting As IDeviceManager._ProcessStartingEventHandler Implements IDeviceManager._ProcessStarting
        Protected Overridable Sub OnProcessCompleted(ByVal sender As Object, e As ExeWrapperProcessCompletedEventArgs) _
            Handles _devcon._ProcessCompleted, _dpinst._ProcessCompleted
            RaiseEvent _ProcessCompleted(Me, e)
            ' A completed tool run that asks for it gets a synchronous refresh on the raising
            ' thread after listeners have seen the completion; Refresh returns False at once if
            ' one is already running.
            If e.RefreshRequired Then
                Me.Refresh()
            End If
        End Sub
        Public Event _ProcessCompleted As IDeviceManager._ProcessCompletedEventHandler Implements IDeviceManager._ProcessCompleted

#End Region


#Region "EXECUTABLE"
        Protected Overridable Sub OnRefreshed(ByVal e As System.EventArgs)
            RaiseEvent _Refreshed(Me, e)
        End Sub

        Public Event _Refreshed As IDeviceManager._RefreshedEventHandler Implements IDeviceManager._Refreshed

        Public Event _MonitoredContentChanged As IDeviceManager._MonitoredContentChangedEventHandler Implements IDeviceManager._MonitoredContentChanged

        Protected Overridable Function OnStatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) As DialogResult _
            Handles _usbs._StatusChanged, _driverPackages__setup._StatusChanged, _driverPackages__installed._StatusChanged
            ' Forwards status changes from all three collections with Me as sender; the function
            ' returns the default DialogResult.
            RaiseEvent _StatusChanged(Me, e)
        End Function
        Public Event _StatusChanged As IDeviceManager._StatusChangedEventHandler Implements IDeviceManager._StatusChanged

        ''' <summary>
        ''' Raised from the RefreshBlocked setter only on an actual change, so it can run on a pool
        ''' thread.
        ''' </summary>
        Protected Overridable Sub OnRefreshBlockedChanged(ByVal e As System.EventArgs)
            RaiseEvent _RefreshBlockedChanged(Me, e)
        End Sub
        Public Event _RefreshBlockedChanged As IDeviceManager._RefreshBlockedChangedEventHandler Implements IDeviceManager._RefreshBlockedChanged

        Protected Overridable Sub OnExitRequired(ByVal e As System.EventArgs)
            RaiseEvent _ExitRequired(Me, e)
        End Sub
        Public Event _ExitRequired As IDeviceManager._ExitRequiredEventHandler Implements IDeviceManager._ExitRequired

        Protected Overridable Sub OnClosed(ByVal e As System.EventArgs)
            RaiseEvent _Closed(Me, e)
        End Sub
        Public Event _Closed As IDeviceManager._ClosedEventHandler Implements IDeviceManager._Closed
#End Region


        ''' <summary>
        ''' WithEvents links its process events to OnProcessStarting and OnProcessCompleted;
        ''' replacing it through Devcon moves those handlers to the new instance.
        ''' </summary>
        Private WithEvents _devcon As IExeDevconWrapper
        Public Property Devcon() As IExeDevconWrapper Implements IDeviceManager.Devcon
            Get
                Return Me._devcon
            End Get
            Set(ByVal value As IExeDevconWrapper)
                Me._devcon = value
            End Set
        End Property

        ''' <summary>
        ''' Driver tool wrapper, also WithEvents, so its start and completion events reach the same
        ''' handlers as the device tool's.
        ''' </summary>
        Private WithEvents _dpinst As IExeDPInstWrapper
        Public Property DPInst() As IExeDPInstWrapper Implements IDeviceManager.Dpinst
            Get
                Return Me._dpinst
            End Get
            Set(ByVal value As IExeDPInstWrapper)
                Me._dpinst = value
            End Set
        End Property

        ''' <summary>
        ''' Concrete type so the Handles clauses bind; the USBs setter casts the interface back and
        ''' throws InvalidCastException for another implementation.
        ''' </summary>
        Private WithEvents _usbs As UsbCollection
        Public Property USBs() As IUSBCollection Implements IDeviceManager.USBs
            Get
                Return Me._usbs
            End Get
            Set(ByVal value As IUSBCollection)
                Me._usbs = CType(value, UsbCollection)
            End Set
        End Property


        ''' <summary>
        ''' The async refresh path checks and sets this under _refreshBlockedLock; other callers
        ''' assign it directly.
        ''' </summary>
        Private _refreshBlocked As Boolean
        Private ReadOnly _refreshBlockedLock As New Object
        Public Property RefreshBlocked() As Boolean Implements IDeviceManager.RefreshBlocked
            Get
                Return _refreshBlocked
            End Get
            Set(ByVal value As Boolean)
                If _refreshBlocked <> value Then
                    _refreshBlocked = value
                    Me.OnRefreshBlockedChanged(System.EventArgs.Empty)
                End If
            End Set
        End Property


        ''' <summary>
        ''' Progress object of the installed-package collection, captured in the constructor and set
        ''' to Nothing by Dispose.
        ''' </summary>
        Public ReadOnly Property Progress() As AsyncProgress Implements IDeviceManager.Progress
            Get
                Return _instDriverPackages_progress
            End Get
        End Property


        ''' <summary>
        ''' Reports the value of the first non-Nothing collection in the order USB, setup,
        ''' installed, and False when all are Nothing; the setter applies the value to every
        ''' collection that exists.
        ''' </summary>
        Public Property Monitored() As Boolean Implements IDeviceManager.Monitored
            Get
                Dim tcollectionList As New List(Of ITCollection)
                tcollectionList.Add(Me.USBs)
                tcollectionList.Add(Me.DriverPackages__setup)
                tcollectionList.Add(Me.DriverPackages__installed)
                For Each monitoredCollection In tcollectionList
                    If monitoredCollection IsNot Nothing Then
                        Return monitoredCollection.Monitored
                    End If
                Next
                Return False
            End Get
            Set(ByVal value As Boolean)
                Dim tcollectionList As New List(Of ITCollection)
                tcollectionList.Add(Me.USBs)
                tcollectionList.Add(Me.DriverPackages__setup)
                tcollectionList.Add(Me.DriverPackages__installed)
                For Each monitoredCollection In tcollectionList
                    If monitoredCollection IsNot Nothing Then monitoredCollection.Monitored = value
                Next
            End Set
        End Property


        ''' <summary>
        ''' WithEvents so monitored-change, status and find-solution events of this collection are
        ''' handled here.
        ''' </summary>
        Private WithEvents _driverPackages__setup As IDriverPackageCollection__setup
        Public ReadOnly Property DriverPackages__setup() As IDriverPackageCollection__setup Implements IDeviceManager.DriverPackages__setup
            Get
                Return Me._driverPackages__setup
            End Get
        End Property

        ''' <summary>
        ''' WithEvents for the same handlers as the setup collection; its progress object feeds
        ''' Progress.
        ''' </summary>
        Private WithEvents _driverPackages__installed As IDriverPackageCollection__installed
        Public ReadOnly Property DriverPackages__installed() As IDriverPackageCollection__installed Implements IDeviceManager.DriverPackages__installed
            Get
                Return Me._driverPackages__installed
            End Get
        End Property


        Dim WithEvents _instDriverPackages_progress As AsyncProgress


#Region "CONNECTED DEVICE AND FAULT"
        Public Overridable ReadOnly Property RebootRequired() As Boolean Implements IDeviceManager.RebootRequired
            Get
                ' Read from shared properties on every access; nothing is cached here.
                Return Common.DeviceManager.Properties.DeviceManger.RebootRequired
            End Get
        End Property

        ''' <summary>
        ''' Liefert den aktuellen Status der Administratorrechte
        ''' </summary>
        ''' <value>true falls keine Administratorrechte vorhanden sind, sonst false.</value>
        Public Overridable ReadOnly Property AdminRightRequired() As Boolean Implements IDeviceManager.AdminRightRequired
            Get
                ' Inverted: True means the process lacks admin rights.
                Return Not (Common.DeviceManager.Properties.DeviceManger.IsAdmin)
            End Get
        End Property

        Public Overridable ReadOnly Property WindowsupdateInstallerBusy() As Boolean Implements IDeviceManager.WindowsupdateInstallerBusy
            Get
                Return Common.DeviceManager.Properties.DeviceManger.WindowsupdateInstallerBusy
            End Get
        End Property
#End Region


        Public Overrides ReadOnly Property Installed() As Boolean
            Get
                ' Any missing collection, as after Dispose, counts as not installed; otherwise all
                ' three must report installed.
                If Me.USBs Is Nothing OrElse Me.DriverPackages__installed Is Nothing OrElse Me.DriverPackages__setup Is Nothing Then
                    Return False
                End If
                Return CType(Me.DriverPackages__setup, IDriverPackageCollection).Installed _
                    AndAlso CType(Me.DriverPackages__installed, IDriverPackageCollection).Installed _
                    AndAlso Me.USBs.Installed
            End Get
        End Property

        Public Overrides ReadOnly Property IsTemplate() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsBusy() As Boolean Implements IDeviceManager.IsBusy
            Get
                ' Base busy or a blocked refresh decides first; missing parts give False rather
                ' than throwing, and otherwise any busy collection or tool wrapper makes the
                ' manager busy.
                If MyBase.IsBusy _
                OrElse Me.RefreshBlocked Then
                    Return True
                ElseIf Me.USBs Is Nothing _
                OrElse Me.DriverPackages__installed Is Nothing _
                OrElse Me.DriverPackages__setup Is Nothing _
                OrElse Me.Devcon Is Nothing _
                OrElse Me.DPInst Is Nothing Then
                    Return False
                End If
                Return Me.USBs.IsBusy _
                    OrElse Me.DriverPackages__installed.IsBusy _
                    OrElse Me.DriverPackages__setup.IsBusy _
                    OrElse Me.Devcon.IsBusy _
                    OrElse Me.DPInst.IsBusy
            End Get
        End Property

        Public Overrides ReadOnly Property StatusImage(Optional ByVal considerInfo As Boolean = False) As Bitmap
            Get
                Return MyBase.StatusImage(considerInfo)
            End Get
        End Property

        ''' <summary>
        ''' The manager is its own owner, which is why ShowException in the async refresh reaches
        ''' the message event.
        ''' </summary>
        Public Overrides ReadOnly Property DeviceManager() As IDeviceManager
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace
