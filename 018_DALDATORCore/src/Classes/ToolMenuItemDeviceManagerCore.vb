' Base for menu items that run a subclass command against a device manager when clicked, on a
' thread-pool thread unless FunctionAsync is overridden. The command is framed by log banners and
' runs with manager refreshes blocked and the shared busy flag set. A True result or any exception
' triggers a blocking refresh. SetState derives enabled and checked state from that flag, the
' manager and the subclass properties, and reruns on Mono when the owning drop-down opens.
' Language changes from the manager retranslate the item.
Imports System.ComponentModel

Namespace Classes
Public MustInherit Class ToolMenuItemDeviceManagercore

    Inherits DALDATOR.Core.Classes.ToolMenuItemBase

#Region "Constructor"
    Public Sub New(ByVal deviceManager As Core.INTERFACEs.IDeviceManager)
        MyBase.New()
        MyBase.CheckOnClick = False

        _deviceManager = deviceManager
        SetToolTipText(Nothing)
        ' The item is translated at once only when a manager is given; later changes arrive
        ' through its language event.
        If Not deviceManager Is Nothing Then
            SetLanguage(deviceManager.Language)
        End If

    End Sub
#End Region

#Region "Dispose"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Clearing the field detaches the manager's events; a command already running still
        ' reaches the manager through the temporary copy.
        _deviceManager = Nothing
    End Sub

#End Region

#Region "function"
    Protected Overrides Sub Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If FunctionAsync Then
            ' By default the command runs on a thread-pool thread; the Nothing state argument is
            ' not used.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.myFunction, Nothing)
        Else
            myFunction()
        End If
    End Sub
    Public Sub ForceSetState()
        SetState()
    End Sub
    Protected Sub myFunction()
        Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "")
        Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "===============================================================")
        Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "==========")
        Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "")
        ' Kept so the DeviceManager property still returns this manager if Dispose clears the
        ' field while the command runs.
        Me._deviceManager_temporary = Me.DeviceManager
        Dim refreshNeeded As Boolean = False
        ' Blocks refreshes until both the command and its optional refresh are over.
        Me.DeviceManager.RefreshBlocked = True
        Try
            ' Shared flag: while any item's command runs, SetState disables every item of this
            ' class.
            Me._isBusy = True
            refreshNeeded = Me.FunctionMethod
        Catch e As Exception
            ' An aborted thread shows no message. Finally still runs, and since refreshNeeded is
            ' still False, no refresh follows.
            If TypeOf e Is System.Threading.ThreadAbortException Then Exit Sub
            If Me.DeviceManager Is Nothing Then
                MsgBox(e.Message, MsgBoxStyle.Critical)
            Else
                Me.DeviceManager.ShowException(e)
            End If

            ' After a failure the display is refreshed even though the command returned no result.
            refreshNeeded = True
        Finally
            Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "")
            Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "==========")
            Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperCommands, "===============================================================")
            ' The refresh runs still blocked (RefreshByBlocking releases the block after it): run
            ' unblocked, the changes the command made (watched folders, registry) started an async
            ' refresh beside it, which disposed the items this one was reading.
            If refreshNeeded Then Me.DeviceManager.RefreshByBlocking()
            ' Clears the block also when no refresh ran.
            Me.DeviceManager.RefreshBlocked = False
            Me._deviceManager_temporary = Nothing
            Me._isBusy = False
        End Try
    End Sub
    Public MustOverride Function FunctionMethod() As Boolean
#End Region

#Region "state"
    Private Shared _isBusy As Boolean
    Private _deviceManager_temporary As Core.INTERFACEs.IDeviceManager 'To be sure of a possible violent dispose
    Protected Overrides Sub SetState()
        Dim isEnabled As Boolean = False
        Dim isChecked As Boolean = False
        ' Checked in this order: a running command, a missing manager, then a busy manager, each
        ' forcing disabled and unchecked. Only otherwise does the subclass decide.
        If ToolMenuItemDeviceManagercore._isBusy Then
            isEnabled = False : isChecked = False
        ElseIf Me.DeviceManager Is Nothing Then
            isEnabled = False : isChecked = False
        ElseIf Me.DeviceManager.IsBusy Then
            isEnabled = False : isChecked = False
        Else
            isEnabled = Me.FunctionEnabled
            isChecked = Me.FunctionChecked
        End If
        MyBase.Enabled = isEnabled
        MyBase.Checked = isChecked
    End Sub
    Public MustOverride ReadOnly Property FunctionEnabled() As Boolean

    Protected WithEvents _deviceManager As Core.INTERFACEs.IDeviceManager

    ''' <summary>
    ''' The base refreshes an item of a drop-down when its owner item opens, found as OwnerItem when
    ''' the owner changes; Mono raises OwnerChanged before it sets OwnerItem (.NET takes it from the
    ''' owning drop-down), so the item kept the state it had when made: disabled, without a manager.
    ''' </summary>
    Private WithEvents _ownerItem__mono As System.Windows.Forms.ToolStripDropDownItem
    Private Sub Me_OwnerChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.OwnerChanged
        ' Hooks the drop-down's owner item only when OwnerItem is still Nothing and Owner is a
        ' drop-down. Otherwise Nothing unhooks any earlier one.
        _ownerItem__mono = If(OwnerItem Is Nothing AndAlso TypeOf Owner Is System.Windows.Forms.ToolStripDropDown, TryCast(CType(Owner, System.Windows.Forms.ToolStripDropDown).OwnerItem, System.Windows.Forms.ToolStripDropDownItem), Nothing)
    End Sub
    Private Sub _ownerItem__mono_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ownerItem__mono.DropDownOpening
        SetState()
    End Sub

    ''' <summary>
    ''' Empty hooks that subclasses override to react to manager events without wiring their own
    ''' handlers.
    ''' </summary>
    Protected Overridable Sub OnDeviceManager__MonitoredContentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._MonitoredContentChanged
    End Sub
    Protected Overridable Sub OnDeviceManager__ProcessCompleted(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ExeWrapperProcessCompletedEventArgs) Handles _deviceManager._ProcessCompleted
    End Sub
    Protected Overridable Sub OnDeviceManager__ProcessStarting(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ExeWrapperProcessStartingEventArgs) Handles _deviceManager._ProcessStarting
    End Sub
    Protected Overridable Sub OnDeviceManager__Refreshed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._Refreshed
    End Sub
    Private Sub _deviceManager__LanguageChanged(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.LanguageChangedEventArgs) Handles _deviceManager._LanguageChanged
        Me.SetLanguage(e.Language)
    End Sub

#End Region

#Region "attributes"
    Public Overridable ReadOnly Property FunctionChecked() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Overriding this with False runs the command synchronously on the clicking thread.
    ''' </summary>
    Public Overridable ReadOnly Property FunctionAsync() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overridable ReadOnly Property DeviceManager() As Core.INTERFACEs.IDeviceManager
        Get
            ' Falls back to the copy held during a command, so after disposal it returns Nothing
            ' only once no command is running.
            If Me._deviceManager Is Nothing Then
                Return Me._deviceManager_temporary
            End If
            Return Me._deviceManager
        End Get
    End Property
#End Region

End Class
End Namespace
