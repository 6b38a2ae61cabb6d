' Keeps an item's current errors, warnings and infos, sets or clears them from its list of
' supported notifies, and runs their solutions. Each change to one of the three collections
' rebuilds the matching lists in the per-owner nodes, so the owner-indexed Errors, Warnings and
' Item properties follow the flat ones. FindSolution walks errors, then warnings, then infos, and
' wraps each notify's solution in Begin and End events. Those events also mark the item busy and
' start and end the device manager's state thread. UI objects (context menu, info screen) are made
' and disposed on InvokableControl's thread through invoke. Derived classes supply the menu, the
' supported notifies and the info screen.
Imports System.ComponentModel
Imports DALDATOR.Core.Common.DeviceManager.Functions

Namespace Classes
Partial Public MustInherit Class T
	Implements DALDATOR.Core.INTERFACEs.IT

#Region "FindSolution"
	Public Event _FindSolutionBegin As INTERFACEs.IT._FindSolutionBeginEventHandler Implements INTERFACEs.IT._FindSolutionBegin
	''' <summary>
	''' Runs before each notify's solution: marks the item busy, starts the state thread under the
	''' args' ID, keeps the first open run's args, then lets handlers cancel through e.Cancel, which
	''' the caller reads from the returned args. A disposed item returns e without starting
	''' anything.
	''' </summary>
	Protected Overridable Function OnFindSolutionBegin(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs) As CancelEventArgs
		If Me.IsDisposed Then Return e
		_isBusy__findSolution = True
		' The cast requires DeviceManager to be a Classes.DeviceManager; any other IDeviceManager
		' implementation fails here with InvalidCastException.
		CType(Me.DeviceManager, Classes.DeviceManager).setStateThread__start(e.ID)
		' Only the outermost run's args are kept; nested begins leave them, and OnFindSolutionEnd
		' and Dispose use them to tell which run is open.
		If _findSolutionBegin__e Is Nothing Then _findSolutionBegin__e = e

		RaiseEvent _FindSolutionBegin(Me, e)
		Return e
	End Function
	Public Event _FindSolutionEnd As INTERFACEs.IT._FindSolutionEndEventHandler Implements INTERFACEs.IT._FindSolutionEnd
	''' <summary>
	''' Counterpart of OnFindSolutionBegin, called from FindSolution's Finally block so it runs on
	''' every exit path, including Cancel and exceptions.
	''' </summary>
	Protected Overridable Sub OnFindSolutionEnd(ByVal sender As Object, ByVal e As EventArgs.TFindSolutionEventArgs)
		If Me.IsDisposed Then Return
		' The args are compared by ID (DeviceManager.FindSolution ends its run with new args of the
		' same ID), so ending a nested run leaves the outer run busy and its args in place.
		If _findSolutionBegin__e Is Nothing OrElse _findSolutionBegin__e.ID = e.ID Then _isBusy__findSolution = False
		' The state thread is ended under the args' ID on every End, whether or not this was the
		' outer run.
		CType(Me.DeviceManager, Classes.DeviceManager).setStateThread__end(e.ID)

		If _findSolutionBegin__e IsNot Nothing AndAlso _findSolutionBegin__e.ID = e.ID Then _findSolutionBegin__e = Nothing
		RaiseEvent _FindSolutionEnd(Me, e)
	End Sub

	''' <summary>
	''' Args of the outermost FindSolution run still open; Nothing when no run is open.
	''' </summary>
	Private _findSolutionBegin__e As EventArgs.TFindSolutionEventArgs
	Protected _isBusy__findSolution As Boolean

#End Region

	Protected _isEmpty As Boolean
	Protected _supportedNotifies As New TNotifyCollection
	''' <summary>
	''' Field initializers run before the constructor body, so these overridable factories run
	''' before a derived class's own fields and constructor are set up; overrides must not depend on
	''' them.
	''' </summary>
	Protected _warnings As TNotifyCollection = createWarningCollection()
	Protected _errors As TNotifyCollection = createErrorCollection()
	Protected _infos As TNotifyCollection = createInfoCollection()
	''' <summary>
	''' One node per TNotifyOwner value, filled by the New(deviceManager) constructor and indexed by
	''' the enum's numeric value.
	''' </summary>
	Private _nodes As New List(Of node)
	Private _tag As Object
	Private _isDisposed As Boolean
	Private _isDisposing As Boolean
	Protected _isBusy__refreshing As Boolean
	Protected _isBusy__refreshingNotifies As Boolean
	Protected _isBusy__refreshingProperties As Boolean
	''' <summary>
	''' Reused buffer for Notifies; each read clears and refills it.
	''' </summary>
	Protected _notifies As New TNotifyCollection
	Protected Friend _invokableControl As System.Windows.Forms.Control
	Private _notifyScreen As TInfoScreen
	Private _createInfoScreen As TInfoScreen
	''' <summary>
	''' WithEvents wires the LanguageChanged and Refreshed handlers; setting it to Nothing in
	''' Dispose unhooks them.
	''' </summary>
	Protected Friend WithEvents _deviceManager As INTERFACEs.IDeviceManager
	Protected _contextMenu As ToolContextMenuBase

	Protected MustOverride Function createToolContextMenu() As ToolContextMenuBase
	Protected MustOverride Function createSupportedNotifyArray() As INTERFACEs.IUserNotify()
	Protected MustOverride Function createInfoScreen(ByVal Obj As Object) As TInfoScreen

	Public Overridable ReadOnly Property IsEmpty() As Boolean Implements INTERFACEs.IT.IsEmpty
		Get
			Return _isEmpty
		End Get
	End Property

	Public Overridable ReadOnly Property ToolTipText() As String Implements INTERFACEs.IT.ToolTipText
		Get
			Return DeviceManger.GetNotifyMessageFrom(Me, True)
		End Get
	End Property

	Private Function findSolutionForNotifyCollection(ByVal sourceNotifyList As TNotifyCollection) As Enums.FindSolutionResult
		' A missing list or a disposed item gives NextStep so the caller moves on to the next
		' collection.
		If Me.IsDisposed OrElse sourceNotifyList Is Nothing Then Return Enums.FindSolutionResult.NextStep
		Dim notifyCount As Integer
		' The loop runs over a copy because solutions and device manager refreshes run inside it,
		' and the live collection may change meanwhile.
		Dim tmpCol = sourceNotifyList.Copy
		notifyCount = tmpCol.Count
		Try
			Dim result As Enums.FindSolutionResult
			For Each notify In tmpCol
				' Notifies not in SupportedNotifies, such as ones taken over from another item by
				' addNotifies__fromT, are skipped.
				If SupportedNotifies.Contains(notify) Then
					result = FindSolution(notify)
					If result = Enums.FindSolutionResult.Cancel Then Return Enums.FindSolutionResult.Cancel
				End If
			Next
		Catch ex As Exception
			' Any exception during the walk counts as Cancel, so the whole FindSolution run stops.
			Return Enums.FindSolutionResult.Cancel
		End Try
		Return Enums.FindSolutionResult.NextStep
	End Function
	Public Overridable Function FindSolution(ByVal notify As INTERFACEs.IUserNotify) As Enums.FindSolutionResult Implements INTERFACEs.IT.FindSolution
		' Every guard returns NextStep rather than Cancel, so a notify that can't or needn't be
		' solved here doesn't stop the run. The cast to UserNotify throws for other IUserNotify
		' implementations.
		If notify Is Nothing OrElse Me.IsDisposed OrElse Not CType(notify, UserNotify)._canRunByFindSolution OrElse Not notify.CanFindSolution OrElse Not notify.NotifyEnabled(Me) Then Return Enums.FindSolutionResult.NextStep

		' The ID joins a fixed prefix with this item's hash code, so every single-notify run on
		' the same item carries the same ID.
		Dim e As New EventArgs.TFindSolutionEventArgs(Me, String.Concat(Common.DeviceManager.Strings.DeviceManger.FindSolution__singleNotify__, CStr(Me.GetHashCode())), CType(notify, INTERFACEs.ITNotifyData))

		Try
			' A handler that sets Cancel stops the run; the Finally block still raises the End
			' event.
			If OnFindSolutionBegin(Me, e).Cancel Then Return Enums.FindSolutionResult.Cancel
			Dim infoargs As New EventArgs.NotifyFindSolutionEventArgs(Me, False)
			Try
				' Exceptions from the notify's own solution are caught here, inside the outer Try,
				' so OnFindSolutionEnd still runs after the message.
				notify.FindSolution(Me, infoargs)
			Catch ex As Exception
				' A thread abort is passed on instead of being shown as a notify failure; other
				' exceptions are shown and give Cancel.
				If TypeOf ex Is System.Threading.ThreadAbortException Then Throw ex

				DeviceManager.ShowMessage(String.Format("'{0}' caused follow exception:{1}{1}{2}", notify.GetType.FullName, vbNewLine, ex.Message), MsgBoxStyle.Critical)
				Return Enums.FindSolutionResult.Cancel
			End Try

			' The notify asks through infoargs for a full refresh of the device manager.
			If infoargs.RefreshDeviceManagerRequired Then
				DeviceManager.Refresh()
			End If
			' Checked again because the solution and the refresh have run; a disposed item gives
			' NextStep so nothing more is read from it.
			If Me.IsDisposed Then Return Enums.FindSolutionResult.NextStep
			' Cancel only when the notify asked for it and still applies to this item; if the
			' problem is gone, the run goes on.
			If infoargs.CancelDeviceManagerFindSolution AndAlso notify.NotifyEnabled(Me) Then
				' MessageHandled of 0 means the notify showed nothing itself, so a generic failure
				' message with the notify's text is shown.
				If infoargs.MessageHandled = 0 Then
					DeviceManager.ShowMessage(String.Format("Troubleshooting faild:{0}{0}{1}", vbNewLine, String.Format("{0}", notify.Message)), MsgBoxStyle.Critical)
				End If
				Return Enums.FindSolutionResult.Cancel
			Else
				Return Enums.FindSolutionResult.NextStep
			End If
		Finally
			OnFindSolutionEnd(Me, e)
		End Try
	End Function

	Public Overrides Function ToString() As String
		Return ToStringBase()
	End Function

	Protected Function ToStringBase() As String
		' Example: an item of type Foo with 2 errors, no warnings and 1 info gives "Foo :: (2)Err,
		' (0)Warning, (1)Info".
		Return String.Format("{0} :: ({1})Err, ({2})Warning, ({3})Info", TypeName(Me), Errors.Count, Warnings.Count, Infos.Count)
	End Function

	''' <summary>
	''' Runs the solutions of the current errors, then warnings, then infos; the first Cancel stops.
	''' </summary>
	Public Overridable Function FindSolution() As Enums.FindSolutionResult Implements INTERFACEs.IT.FindSolution
		If Me.IsDisposed Then Return Enums.FindSolutionResult.NextStep
		For Each col As TNotifyCollection In New TNotifyCollection() {Errors, Warnings, Infos}
			If findSolutionForNotifyCollection(col) = Enums.FindSolutionResult.Cancel Then Return Enums.FindSolutionResult.Cancel
		Next
		Return Enums.FindSolutionResult.NextStep
	End Function

	Public Overridable ReadOnly Property FindSolutionRequired() As Boolean Implements INTERFACEs.IT.FindSolutionRequired
		Get
			If Me.IsDisposed Then Return False
			' OrElse stops at the first collection that reports a required solution.
			Return Errors.FindSolutionRequired(Me) OrElse Warnings.FindSolutionRequired(Me) OrElse Infos.FindSolutionRequired(Me)
		End Get
	End Property

	Public Overridable ReadOnly Property IsTemplate() As Boolean Implements INTERFACEs.IT.IsTemplate
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property Installed() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' All current notifies: errors, warnings and infos.
	''' </summary>
	Public ReadOnly Property Notifies() As TNotifyCollection Implements INTERFACEs.IT.Notifies
		Get
			' Callers get the same instance each time, so a collection held from an earlier read
			' is emptied and refilled by the next one.
			_notifies.Clear()
			' A disposed item returns the emptied buffer, since its three collections are gone.
			If Me.IsDisposed Then Return _notifies
			_notifies.AddRange(Errors)
			_notifies.AddRange(Warnings)
			_notifies.AddRange(Infos)
			Return _notifies
		End Get
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Only this constructor builds the nodes, the context menu and the supported notifies; the
	''' menu and notify steps read DeviceManager, so it is stored first.
	''' </summary>
	Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
		_deviceManager = deviceManager
		If deviceManager IsNot Nothing Then
			_invokableControl = deviceManager.InvokableControl
		End If
		' Each owner gets a top node: USB_DRIVER and USB_infx fall under USB_DRIVER; USB_HARDWARE
		' with USB_hwProvider, USB_ID and USB_Param1 to USB_Param3 fall under USB_HARDWARE; every
		' other owner is its own top node.
		Dim topNode As Enums.TNotifyOwner
		For Each owner As Enums.TNotifyOwner In [Enum].GetValues(GetType(Enums.TNotifyOwner))
			Select Case owner
				Case Enums.TNotifyOwner.USB_DeviceDesc
					topNode = Enums.TNotifyOwner.USB_DeviceDesc
				Case Enums.TNotifyOwner.USB_DRIVER, Enums.TNotifyOwner.USB_infx
					topNode = Enums.TNotifyOwner.USB_DRIVER
				Case Enums.TNotifyOwner.USB_HARDWARE, Enums.TNotifyOwner.USB_hwProvider, Enums.TNotifyOwner.USB_ID, Enums.TNotifyOwner.USB_Param1, Enums.TNotifyOwner.USB_Param2, Enums.TNotifyOwner.USB_Param3
					topNode = Enums.TNotifyOwner.USB_HARDWARE
				Case Else
					topNode = owner
			End Select
			' Nodes are appended in GetValues order, which is sorted by value, so _nodes(owner)
			' finds the right node only while the enum's values run 0, 1, 2 and so on without
			' gaps.
			_nodes.Add(New node(owner, topNode))
		Next
		' The menu is made before the supported notifies exist, so a derived createToolContextMenu
		' can't rely on SupportedNotifies.
		createAndSetToolContextMenuNEW()
		createAndAddSupportedNotifyArrayNEW()
	End Sub

	Protected Friend Sub createAndAddSupportedNotifyArrayNEW()
		' Clearing first makes this a full rebuild; createAndAddSupportedNotifyArray alone
		' appends.
		_supportedNotifies.Clear()
		createAndAddSupportedNotifyArray()
	End Sub

	Protected Friend Sub createAndAddSupportedNotifyArray()
		' Templates, caches and items without a device manager get no supported notifies, so
		' RefreshNotifies sets nothing on them.
		If DeviceManager IsNot Nothing AndAlso Not IsTemplate AndAlso Not IsCache Then
			addSupportedNotifyArray(createSupportedNotifyArray())
		End If
	End Sub

	Protected Friend Overridable Sub addSupportedNotifyArray(ByVal ParamArray notifyArray As INTERFACEs.IUserNotify())
		If notifyArray IsNot Nothing Then
			_supportedNotifies.AddRange(notifyArray)
			' Sorted after each add, so the order of SupportedNotifies, and with it the order
			' RefreshNotifies works in, comes from the collection's sort and not from the order of
			' adding.
			_supportedNotifies.Sort()
			' All supported notifies, old and new, get the current language, so added ones don't
			' keep another one.
			setStateLanguage()
		End If
	End Sub

	Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
		setStateLanguage()
	End Sub

	Protected Friend Sub setStateLanguage()
		If SupportedNotifies IsNot Nothing AndAlso DeviceManager IsNot Nothing Then
			For Each notify As INTERFACEs.IUserNotify In SupportedNotifies
				If TypeOf notify Is INTERFACEs.ITNotifyData Then
					' Only notifies that implement ITNotifyData take a language; others are left
					' as they are.
					CType(notify, INTERFACEs.ITNotifyData).SetLanguage(DeviceManager.Language)
				End If
			Next
		End If
	End Sub

	Protected Overridable Function createErrorCollection() As TNotifyCollection
		Return New TNotifyCollection
	End Function

	Protected Overridable Function createWarningCollection() As TNotifyCollection
		Return New TNotifyCollection
	End Function

	Protected Overridable Function createInfoCollection() As TNotifyCollection
		Return New TNotifyCollection
	End Function

	Protected Friend Sub createAndSetToolContextMenuNEW()
		' The old menu is disposed before the new one is made, so a rebuild leaves one menu alive.
		If _contextMenu IsNot Nothing Then
			_contextMenu.Dispose()
			_contextMenu = Nothing
		End If
		createAndSetToolContextMenu()
	End Sub

	Protected Friend Sub createAndSetToolContextMenu()
		If DeviceManager IsNot Nothing AndAlso Not IsTemplate AndAlso Not IsCache Then
			' Made on the program's thread: Mono makes a menu's window with the menu, on the thread
			' that makes it (.NET when it is first shown), and a window of a refresh's thread never
			' painted (an empty box) and held every later Invoke (closeMenu on _Refreshed) for good.
			If InvokableControl IsNot Nothing Then invoke(Sub() _contextMenu = createToolContextMenu()) Else _contextMenu = createToolContextMenu()
		End If
	End Sub

	Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IT.IsDisposed
		Get
			Return _isDisposed
		End Get
	End Property

	Protected ReadOnly Property IsDisposing() As Boolean
		Get
			Return _isDisposing
		End Get
	End Property

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Only the first Dispose(True) releases anything; later calls and Dispose(False) only mark
		' the item disposed.
		If Not _isDisposed AndAlso disposing Then
			' An open FindSolution run is ended first, while IsDisposed is still False, because
			' OnFindSolutionEnd does nothing on a disposed item; this ends the state thread and
			' raises the End event.
			If _findSolutionBegin__e IsNot Nothing Then OnFindSolutionEnd(Me, _findSolutionBegin__e)
			' From here on InfoScreen won't create a screen, so the check below can't make one
			' just to dispose it.
			_isDisposing = True
			' Passed ByRef, so the fields themselves end up Nothing and Errors, Warnings and Infos
			' return Nothing afterwards.
			releaseCollection(_errors)
			releaseCollection(_warnings)
			releaseCollection(_infos)
			If _supportedNotifies IsNot Nothing Then
				For Each notify As INTERFACEs.IUserNotify In _supportedNotifies
					' Supported notifies that implement IDisposable are disposed together with
					' this item.
					If TypeOf notify Is IDisposable Then CType(notify, IDisposable).Dispose()
				Next
				_supportedNotifies.Clear()
			End If
			If _nodes IsNot Nothing Then
				For Each n As node In _nodes
					n.Dispose()
				Next
				_nodes.Clear()
				' With _nodes Nothing, the owner-indexed Errors, Warnings and Item properties
				' return Nothing.
				_nodes = Nothing
			End If
			If InfoScreen IsNot Nothing Then
				' Disposed through invoke so the screen is released on the control's thread.
				invoke(AddressOf InfoScreen.Dispose)
			End If
			If _contextMenu IsNot Nothing Then
restartDispose:
				' Disposing an item removes it from Items, and For Each can't go on over a changed
				' collection, so when the count drops the loop starts over on the shorter list. It
				' ends when the list is empty or a disposal leaves the count as it was.
				For Each item As System.Windows.Forms.ToolStripItem In CType(ContextMenu, System.Windows.Forms.ToolStrip).Items
					Dim itemCount As Integer = CType(ContextMenu, System.Windows.Forms.ToolStrip).Items.Count
					invoke(AddressOf item.Dispose)
					If itemCount <> CType(ContextMenu, System.Windows.Forms.ToolStrip).Items.Count Then GoTo restartDispose
				Next
				invoke(AddressOf _contextMenu.Dispose)
				_contextMenu = Nothing
			End If
			_deviceManager = Nothing
		End If
		' Set even when disposing is False, so the item counts as disposed after any Dispose call.
		_isDisposed = True
		_isDisposing = False
	End Sub

	''' <summary>
	''' ByRef lets the caller's field be set to Nothing, not just cleared.
	''' </summary>
	Private Sub releaseCollection(ByRef col As IList)
		If col IsNot Nothing Then
			col.Clear()
		End If
		col = Nothing
	End Sub

	Public Sub Dispose() Implements INTERFACEs.IT.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Public Overridable Function Refresh() As Boolean Implements INTERFACEs.IT.Refresh
		' The previous flag is restored rather than cleared, so a nested call doesn't end an outer
		' refresh's busy state.
		Dim previousRefreshing As Boolean = _isBusy__refreshing
		Try
			_isBusy__refreshing = True
			If Me.IsDisposed Then Return False
			Return False
		Finally
			_isBusy__refreshing = previousRefreshing
		End Try
	End Function

	Private Sub _deviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed
	End Sub

	Protected Friend Overridable Sub RefreshProperties() Implements INTERFACEs.IT.RefreshProperties
		Dim previousRefreshing As Boolean = _isBusy__refreshingProperties
		Try
			_isBusy__refreshingProperties = True
		Finally
			_isBusy__refreshingProperties = previousRefreshing
		End Try
	End Sub

	''' <summary>
	''' Runs method synchronously on InvokableControl's thread when called from another thread,
	''' otherwise on the caller's thread.
	''' </summary>
	Protected Overridable Sub invoke(ByVal method As System.Threading.ThreadStart)
		If InvokableControl Is Nothing Then
			' Without a control, background and pool threads can't reach the UI thread, so they
			' get a NullReferenceException naming InvokableControl; a foreground thread runs the
			' method directly.
			If System.Threading.Thread.CurrentThread.IsBackground OrElse System.Threading.Thread.CurrentThread.IsThreadPoolThread Then
				Throw New NullReferenceException(New NullReferenceException().Message & vbNewLine & vbNewLine & "ParamName=T.InvokableControl")
			End If
		End If
		If InvokableControl IsNot Nothing AndAlso InvokableControl.InvokeRequired Then
			InvokableControl.Invoke(method)
			Return
		End If
		method.Invoke()
	End Sub

	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		' Equality goes through EqualsT so derived classes can override it; the base compares
		' references.
		Return EqualsT(obj)
	End Function

	Public Overridable Function EqualsT(ByVal Obj As Object) As Boolean
		Return MyBase.Equals(Obj)
	End Function

	''' <summary>
	''' True when obj holds the same errors, warnings and infos as this item.
	''' </summary>
	Protected Function notifyCollectionEqual(ByVal obj As INTERFACEs.IT) As Boolean
		If obj Is Nothing Then Return False
		Return notifyCollectionEqual(Errors, obj.Errors) AndAlso notifyCollectionEqual(Warnings, obj.Warnings) AndAlso notifyCollectionEqual(Infos, obj.Infos)
	End Function

	<DebuggerNonUserCode()> _
	Protected Overridable Function notifyCollectionEqual(ByVal list1 As IList, ByVal list2 As IList) As Boolean
		' Two Nothing lists are equal; one Nothing list against a list is not.
		If list1 Is Nothing AndAlso list2 Is Nothing Then
			Return True
		ElseIf list1 Is Nothing AndAlso list2 IsNot Nothing Then
			Return False
		ElseIf list1 IsNot Nothing AndAlso list2 Is Nothing Then
			Return False
		ElseIf list1.Count <> list2.Count Then
			Return False
		End If
		' Containment is checked both ways after the count test, but multiplicity isn't compared:
		' with equal counts, [a, a, b] and [a, b, b] count as equal.
		For Each item As Object In list1
			If Not list2.Contains(item) Then Return False
		Next
		For Each item As Object In list2
			If Not list1.Contains(item) Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' Sets or clears every supported notify as it applies now; True when any notify is set.
	''' </summary>
	Protected Friend Overridable Function RefreshNotifies() As Boolean Implements INTERFACEs.IT.RefreshNotifies
		' A disposed item reports False without touching the busy flag.
		If Me.IsDisposed Then Return False
		Dim previousRefreshing As Boolean = _isBusy__refreshingNotifies
		Dim found As Boolean = False
		Try
			_isBusy__refreshingNotifies = True
			' found starts False and is raised by the ByRef overload.
			RefreshNotifies(found)
		Finally
			_isBusy__refreshingNotifies = previousRefreshing
		End Try
		Return found
	End Function

	''' <summary>
	''' setNotify returns the addCase it was given, so previousNotifyFound becomes True when any
	''' supported notify applies, not only when something changed. Or, not OrElse, makes every
	''' notify be set or cleared. Example: three notifies enabled as False, True, False give True,
	''' with one set and two cleared.
	''' </summary>
	Protected Overridable Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
		' The For Each casts each item to UserNotify, so every supported notify must be one.
		For Each notify As UserNotify In SupportedNotifies
			previousNotifyFound = previousNotifyFound Or setNotify(notify, notify.NotifyEnabled(Me))
		Next
	End Sub

	Protected Friend Function addNotifies__fromTCollection(ByVal TCollection As INTERFACEs.ITCollection) As Boolean
		' TCollection must not be Nothing; its NotificationsObject is read directly.
		Return addNotifies__fromT(TCollection.NotificationsObject)
	End Function

	''' <summary>
	''' Takes over the current errors, warnings and infos of source (a copy or cache of it).
	''' </summary>
	Protected Sub CopyNotifications(ByVal source As T)
		addNotifies__fromT(source)
	End Sub

	Protected Friend Function addNotifies__fromT(ByVal T As INTERFACEs.IT) As Boolean
		If T Is Nothing Then Return False
		Dim errorsCopy As TNotifyCollection = T.Errors.Copy
		Dim warningsCopy As TNotifyCollection = T.Warnings.Copy
		Dim infosCopy As TNotifyCollection = T.Infos.Copy
		' Or, not OrElse, makes all three lists be added. The result is True when the source holds
		' any notify, since setNotify returns True for each add, even one already present.
		Return addNotifies__fromNotifies(errorsCopy) Or addNotifies__fromNotifies(warningsCopy) Or addNotifies__fromNotifies(infosCopy)
	End Function

	Protected Friend Function addNotifies__fromNotifies(ByVal notifyList As TNotifyCollection) As Boolean
		Dim result As Boolean = False
		For Each notify As INTERFACEs.IUserNotify In notifyList
			' Each notify goes to the list of its own type; one already there is left and not
			' added twice.
			result = result Or setNotify(CType(notify, UserNotify), True)
		Next
		Return result
	End Function

	Public Overridable Function AddUserNotify(ByVal ParamArray userNotifyArray As INTERFACEs.IUserNotify()) As Boolean Implements INTERFACEs.IT.AddUserNotify
		' Supported notifies are only appended here; the result is True whatever the array held.
		addSupportedNotifyArray(userNotifyArray.ToArray())
		Return True
	End Function

	''' <summary>
	''' Returns addCase, not whether Warnings changed; addWarning's own result is dropped. setError
	''' and setInfo work the same way.
	''' </summary>
	Protected Overridable Function setWarning(ByVal msg As UserNotify, ByVal addCase As Boolean) As Boolean
		If addCase Then
			addWarning(msg)
		Else
			removeWarning(msg)
		End If
		Return addCase
	End Function

	Protected Overridable Function addWarning(ByVal warning As UserNotify) As Boolean
		Dim col As TNotifyCollection = Warnings
		' Add and remove do nothing when the notify is already in or already out, and nodes are
		' rebuilt only on a change.
		Dim changed As Boolean = Not col.Contains(warning)
		If changed Then col.Add(warning)
		col = Nothing
		If changed Then joinWarningsNodes()
		Return changed
	End Function

	Protected Overridable Function removeWarning(ByVal warning As UserNotify) As Boolean
		Dim col As TNotifyCollection = Warnings
		Dim changed As Boolean = col.Contains(warning)
		If changed Then col.Remove(warning)
		col = Nothing
		If changed Then joinWarningsNodes()
		Return changed
	End Function

	Protected Overridable Function setNotify(ByVal notify As UserNotify, ByVal addCase As Boolean) As Boolean
		' Each notify goes to the collection of its Type; any type other than Error, Warning or
		' Info throws NotImplementedException.
		Select Case notify.Type
			Case Enums.TNotifyType.Error
				Return setError(notify, addCase)
			Case Enums.TNotifyType.Warning
				Return setWarning(notify, addCase)
			Case Enums.TNotifyType.Info
				Return setInfo(notify, addCase)
			Case Else
				Throw New NotImplementedException()
		End Select
	End Function

	Protected Overridable Function setError(ByVal notify As UserNotify, ByVal addCase As Boolean) As Boolean
		If addCase Then
			addError(notify)
		Else
			removeError(notify)
		End If
		Return addCase
	End Function

	Protected Overridable Function addError(ByVal notify As UserNotify) As Boolean
		Dim col As TNotifyCollection = Errors
		Dim changed As Boolean = Not col.Contains(notify)
		If changed Then col.Add(notify)
		col = Nothing
		If changed Then joinErrorsNodes()
		Return changed
	End Function

	Protected Overridable Function removeError(ByVal notify As UserNotify) As Boolean
		Dim col As TNotifyCollection = Errors
		Dim changed As Boolean = col.Contains(notify)
		If changed Then col.Remove(notify)
		col = Nothing
		If changed Then joinErrorsNodes()
		Return changed
	End Function

	Protected Overridable Function setInfo(ByVal notify As UserNotify, ByVal addCase As Boolean) As Boolean
		If addCase Then
			addInfo(notify)
		Else
			removeInfo(notify)
		End If
		Return addCase
	End Function

	Protected Overridable Function addInfo(ByVal notify As UserNotify) As Boolean
		Dim col As TNotifyCollection = Infos
		Dim changed As Boolean = Not col.Contains(notify)
		If changed Then col.Add(notify)
		If changed Then joinInfosNodes()
		Return changed
	End Function

	Protected Overridable Function removeInfo(ByVal notify As UserNotify) As Boolean
		Dim col As TNotifyCollection = Infos
		Dim changed As Boolean = col.Contains(notify)
		If changed Then col.Remove(notify)
		If changed Then joinInfosNodes()
		Return changed
	End Function

	Private Sub joinInfosNodes()
		' The Info lists of all nodes are emptied and rebuilt from the whole Infos collection, so
		' the nodes match it after each change; the error and warning versions below do the same.
		For Each n As node In _nodes
			n.clear(Enums.TNotifyType.Info)
		Next
		joinNodes(Infos)
	End Sub

	Private Sub joinErrorsNodes()
		For Each n As node In _nodes
			n.clear(Enums.TNotifyType.Error)
		Next
		joinNodes(Errors)
	End Sub

	Private Sub joinWarningsNodes()
		For Each n As node In _nodes
			n.clear(Enums.TNotifyType.Warning)
		Next
		joinNodes(Warnings)
	End Sub

	''' <summary>
	''' Places each notify in its owner's node, in the extra nodes at fixed indexes, and in every
	''' node its InfluencedNodeArray names. node.add skips duplicates, so a notify reached twice is
	''' held once per node.
	''' </summary>
	Private Sub joinNodes(ByVal notifyCollection As IList)
		Dim notify As INTERFACEs.IUserNotify
		Dim owner As Enums.TNotifyOwner
		For Each notify In notifyCollection
			' Indexed by the owner's numeric value; this depends on the enum order rule noted in
			' the constructor.
			_nodes(notify.Owner).add(notify)
			owner = notify.Owner
			If owner = Enums.TNotifyOwner.USB Then
				_nodes(7).add(notify)
			End If
			' Only supported notifies reach the node at index 16, so notifies taken over from
			' another item stay out of it.
			If SupportedNotifies.Contains(notify) Then
				_nodes(16).add(notify)
			End If
			For Each n As node In _nodes
				If notify.InfluencedNodeArray IsNot Nothing Then
					For Each influencedNode As Enums.TNotifyOwner In notify.InfluencedNodeArray
						If n.owner = influencedNode Then
							n.add(notify)
						End If
					Next
				End If
			Next
		Next
	End Sub

	Protected Friend Sub ThrowNotImplementedException(ByVal methodeFullName As String)
		' The message is the default NotImplementedException text followed by the given method
		' name.
		Throw New NotImplementedException(String.Format("{0}{1}{1}methodeFullName={2}{1}", New NotImplementedException().Message, vbNewLine, methodeFullName))
	End Sub

	Public Overridable ReadOnly Property Infos() As TNotifyCollection Implements INTERFACEs.IT.Infos
		<DebuggerNonUserCode()> _
		Get
			Return _infos
		End Get
	End Property

	Public Overridable ReadOnly Property Warnings() As TNotifyCollection Implements INTERFACEs.IT.Warnings
		<DebuggerNonUserCode()> _
		Get
			Return _warnings
		End Get
	End Property

	Public Overridable ReadOnly Property Errors() As TNotifyCollection Implements INTERFACEs.IT.Errors
		<DebuggerNonUserCode()> _
		Get
			Return _errors
		End Get
	End Property

	Public Overridable ReadOnly Property SupportedNotifies() As TNotifyCollection Implements INTERFACEs.IT.SupportedNotifies
		<DebuggerNonUserCode()> _
		Get
			Return _supportedNotifies
		End Get
	End Property

	Public Overridable ReadOnly Property Warnings(ByVal item As Enums.TNotifyOwner) As TNotifyCollection Implements INTERFACEs.IT.Warnings
		Get
			' Nothing after Dispose, when the nodes are gone.
			If _nodes Is Nothing Then Return Nothing
			Return _nodes(item).warnings
		End Get
	End Property

	''' <summary>
	''' The interface's Item indexer gives the Infos list of one owner's node.
	''' </summary>
	Private ReadOnly Property IT_Item(ByVal item As Enums.TNotifyOwner) As TNotifyCollection Implements INTERFACEs.IT.Item
		Get
			If _nodes Is Nothing Then Return Nothing
			Return _nodes(item).infos
		End Get
	End Property

	Public Overridable ReadOnly Property Errors(ByVal item As Enums.TNotifyOwner) As TNotifyCollection Implements INTERFACEs.IT.Errors
		Get
			If _nodes Is Nothing Then Return Nothing
			Return _nodes(item).errors
		End Get
	End Property

	Public Overridable Property Tag() As Object Implements INTERFACEs.IT.Tag
		Get
			Return _tag
		End Get
		Set(ByVal value As Object)
			_tag = value
		End Set
	End Property

	Public Overridable ReadOnly Property InvokableControl() As System.Windows.Forms.Control Implements INTERFACEs.IT.InvokableControl
		Get
			Return _invokableControl
		End Get
	End Property

	Public Overridable ReadOnly Property StatusImage(Optional ByVal considerInfo As Boolean = False) As System.Drawing.Bitmap Implements INTERFACEs.IT.StatusImage
		Get
			Return DeviceManger.GetNotifyImageFrom(Me, considerInfo)
		End Get
	End Property

	Public Overridable ReadOnly Property StatusMessage(Optional ByVal considerInfo As Boolean = False) As String Implements INTERFACEs.IT.StatusMessage
		Get
			Return DeviceManger.GetNotifyMessageFrom(Me, considerInfo)
		End Get
	End Property

	Public Overridable ReadOnly Property InfoScreen() As TInfoScreen Implements INTERFACEs.IT.InfoScreen
		Get
			' Made lazily on first read, and not while disposing.
			If _notifyScreen Is Nothing AndAlso Not _isDisposing Then
				' A foreground, non-pool thread makes the screen directly. Other threads hand
				' creation to the device manager's control, but only once its handle exists;
				' otherwise the result stays Nothing and the next read tries again.
				If Not System.Threading.Thread.CurrentThread.IsBackground AndAlso Not System.Threading.Thread.CurrentThread.IsThreadPoolThread Then
					_notifyScreen = createInfoScreen(Me)
				ElseIf DeviceManager IsNot Nothing AndAlso DeviceManager.InvokableControl IsNot Nothing AndAlso DeviceManager.InvokableControl.IsHandleCreated Then
					_notifyScreen = CType(DeviceManager.InvokableControl.Invoke(New Func(Of TInfoScreen)(Function() createInfoScreen(Me))), TInfoScreen)
				End If
			End If
			Return _notifyScreen
		End Get
	End Property

	Public Overridable ReadOnly Property DeviceManager() As INTERFACEs.IDeviceManager Implements INTERFACEs.IT.DeviceManager
		Get
			Return _deviceManager
		End Get
	End Property

	Public Property ContextMenu() As ToolContextMenuBase Implements INTERFACEs.IT.ContextMenu
		Get
			Return _contextMenu
		End Get
		Set(ByVal value As ToolContextMenuBase)
			_contextMenu = value
		End Set
	End Property

	''' <summary>
	''' True while any refresh flag or the FindSolution flag is set.
	''' </summary>
	Public Overridable ReadOnly Property IsBusy() As Boolean Implements INTERFACEs.IT.IsBusy
		Get
			If IsBusyRefreshing Then
				Return True
			ElseIf IsBusyFindSolution Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Public Overridable ReadOnly Property IsBusyRefreshing() As Boolean Implements INTERFACEs.IT.IsBusyRefreshing
		Get
			If _isBusy__refreshing Then
				Return True
			ElseIf _isBusy__refreshingNotifies Then
				Return True
			ElseIf _isBusy__refreshingProperties Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Public Overridable ReadOnly Property IsBusyFindSolution() As Boolean Implements INTERFACEs.IT.IsBusyFindSolution
		Get
			If _isBusy__findSolution Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Public Overridable ReadOnly Property IsCache() As Boolean Implements INTERFACEs.IT.IsCache
		Get
			Return False
		End Get
	End Property
End Class
#Region "NODE"
	Partial Public MustInherit Class T

	''' <summary>
	''' Per-owner view of the item's notifies, with one list per notify type; T empties and refills
	''' these lists after every change to its own collections.
	''' </summary>
	<DebuggerNonUserCode()> _
	<DebuggerDisplay("{ToString}")> _
	Private Class node
		Implements IDisposable
		Friend errors As New TNotifyCollection
		Friend warnings As New TNotifyCollection
		Friend infos As New TNotifyCollection
		Friend owner As Enums.TNotifyOwner
		''' <summary>
		''' Group owner chosen in T's constructor, for example USB_DRIVER for USB_infx.
		''' </summary>
		Friend topNode As Enums.TNotifyOwner
		Private _isDisposed As Boolean
		Public Overrides Function ToString() As String
			Return String.Format("{0} = ({1})Err, ({2})Warning, ({3})Info", owner.ToString, errors.Count, warnings.Count, infos.Count)
		End Function
		Public Sub New(ByVal node As Enums.TNotifyOwner, ByVal topNode As Enums.TNotifyOwner)
			Me.owner = node
			Me.topNode = topNode
		End Sub
		''' <summary>
		''' Empties the list for one notify type; an unknown type empties nothing.
		''' </summary>
		Friend Sub clear(ByVal type As Enums.TNotifyType)
			Dim targetList As IList
			targetList = Nothing
			Select Case type
				Case Enums.TNotifyType.Error : targetList = errors
				Case Enums.TNotifyType.Warning : targetList = warnings
				Case Enums.TNotifyType.Info : targetList = infos
			End Select
			If Not targetList Is Nothing Then targetList.Clear()
			targetList = Nothing
		End Sub
		''' <summary>
		''' Adds the notify to the list for its type and returns True. It returns False for an
		''' unknown type or for a notify already present.
		''' </summary>
		Friend Function add(ByVal notify As INTERFACEs.IUserNotify) As Boolean
			Dim targetList As IList
			targetList = Nothing
			Select Case notify.Type
				Case Enums.TNotifyType.Error : targetList = errors
				Case Enums.TNotifyType.Warning : targetList = warnings
				Case Enums.TNotifyType.Info : targetList = infos
			End Select
			If targetList Is Nothing Then Return False
			If targetList.Contains(notify) Then Return False
			targetList.Add(notify)
			targetList = Nothing
			Return True
		End Function
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' Only the first Dispose(True) releases the lists; the disposed flag is set on every
			' call.
			If Not Me._isDisposed AndAlso disposing Then
				releaseCollection(errors)
				releaseCollection(warnings)
				releaseCollection(infos)
			End If
			Me._isDisposed = True
		End Sub
		Private Sub releaseCollection(ByRef col As IList)
			If Not col Is Nothing Then
				col.Clear()
			End If
			' TypeOf on Nothing is False, so a list that is already gone is only set to Nothing.
			If TypeOf col Is IDisposable Then CType(col, IDisposable).Dispose()
			col = Nothing
		End Sub
		Public Sub Dispose() Implements System.IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
	End Class
End Class
#End Region

End Namespace
