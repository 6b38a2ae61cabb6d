' Provides three WinForms controls bound to a Py device presentation. DevicePyrTaskButton resolves
' its configured PyrTask into an effective task: scan tasks become collection or single-file tasks
' depending on whether a selected device collection is presented. When clicked, it runs that task
' on the collection or the source object, and on OK it opens DevicePyrForm. The dialog bounds and
' flags are persisted through file-stream load and save events. The button computes its caption in
' the Text getter unless a user text is stored, and it refreshes the caption when completion
' events arrive. DevicePyrLastUsedFileLabel shows and opens the folder of the last used pyr file,
' and DeviceParameterDisplays is a white grid container of DeviceParameterDisplay controls.
Imports System.Threading

Namespace DALDATOR.Devices.Forms
Public Class DevicePyrTaskButton
    Inherits DeviceButton(Of Settings.DevicePyrSettings)

    ''' <summary>
    ''' With no Py and an Undefined task, the Text getter returns "Name.Settings.PyrTask=Undefined"
    ''' until a real task is set.
    ''' </summary>
    Sub New()
        Me.New(Nothing, Py.PyrTask.Undefined)
    End Sub
    Sub New(ByVal task As Py.PyrTask, Optional ByVal bShowdialog As Boolean = False)
        Me.New(Nothing, task, bShowdialog)
    End Sub
    ''' <summary>
    ''' Settings are filled before SetButtonImage because the image depends on Settings.PyrTask.
    ''' Text is set to "" so that bUserTextEnabled stays false and the computed caption is used.
    ''' </summary>
    Sub New(ByVal py As Py, ByVal task As Py.PyrTask, Optional ByVal bShowdialog As Boolean = False)
        MyBase.New(py, New Settings.DevicePyrSettings)
        Settings.PyrTask = task
        Settings.bShowdialog = bShowdialog
        SetButtonImage()
        Me.Text = ""
        Me.ImageAlign = ContentAlignment.MiddleLeft
        Me.TextAlign = ContentAlignment.MiddleCenter
        Me.TextImageRelation = TextImageRelation.Overlay
        Me.AutoEllipsis = True
    End Sub

    ''' <summary>
    ''' A single nonsignaled event that is handed to every task call in RunFunctionByMyPyrTask and
    ''' to DevicePyrForm.ShowDialog.
    ''' </summary>
    Private _autoresetevent As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' The button's image tells the kind of task: delete, print, load/restore or save/backup.
    ''' </summary>
    Private Sub SetButtonImage()
        ' The image is chosen from the configured Settings.PyrTask name, not the resolved PyrTask,
        ' by prefix. For example, "DeleteCollection" gets del16, "RestoreScan" gets open16, "None"
        ' gets no image, and any other name, such as "BackupScan" or "Undefined", falls through to
        ' save16.
        Dim task As String = Settings.PyrTask.ToString
        Image = If(task.StartsWith("Delete"), API.Resources22.del16, If(task.StartsWith("Print"), API.Resources22.print16,
                If(task.StartsWith("Load") OrElse task.StartsWith("Restore"), API.Resources22.open16, If(task = "None", Nothing, API.Resources22.save16))))
    End Sub
    ''' <summary>
    ''' The image is recomputed only when the PyrTask setting changes; other presentation settings
    ''' leave it as is.
    ''' </summary>
    Private Sub DevicePyrTaskButton_PresentationSettingChanged(ByVal sender As Object, ByVal e As Settings.DevicePresentationSettingChangedEventArgs) Handles Me.PresentationSettingChanged
        If e.SettingName = Forms.Settings.SettingName.PyrTask Then
            SetButtonImage()
        End If
    End Sub
    ''' <summary>
    ''' The dialog opens only when the task reports OK, which every collection task does
    ''' unconditionally. It is positioned from Settings.DialogBounds, and rec is written back to the
    ''' settings once the form closes.
    ''' </summary>
    Protected Overrides Sub RunFunction(presentationSettings As Settings.DevicePresentationSettings)
        If RunFunctionByMyPyrTask() = DialogResult.OK Then
            Dim rec = Settings.DialogBounds
            Using f As New DevicePyrForm
                f.ShowDialog(rec.Location, rec.Size, PresentedObject, Settings.bExpandTheList, Settings.bDontShowMsgBoxAgain, Me.Font, _autoresetevent)
            End Using
            Settings.DialogBounds = rec
        End If

    End Sub


    ''' <summary>
    ''' Load and save must build the same keys. The prefix already ends in ".Form", so the X key
    ''' becomes "DevicePyrButton.Form.Form.X".
    ''' </summary>
    Protected Overridable Sub OnFileStreaming(e As RaiseEventArgs)
        Dim prefix = String.Format("{0}.Form", "DevicePyrButton")
        Select Case e.EventName
            Case Enums.EventName.FileStreamLoading
                With CType(e.e, FileStreamLoadingEventArgs)
                    Dim x As Integer = CInt(.Load(String.Format("{0}.Form.X", prefix), "0"))
                    Dim y As Integer = CInt(.Load(String.Format("{0}.Form.Y", prefix), "0"))
                    Dim w As Integer = CInt(.Load(String.Format("{0}.Form.Width", prefix), "0"))
                    Dim h As Integer = CInt(.Load(String.Format("{0}.Form.Height", prefix), "0"))
                    ' A missing key loads as "0", so the stored bounds are replaced only when all
                    ' four values are positive. A saved X of 0 therefore keeps the current
                    ' DialogBounds.
                    If x > 0 AndAlso y > 0 AndAlso w > 0 AndAlso h > 0 Then
                        Settings.DialogBounds = New Rectangle(x, y, w, h)
                    End If
                    ' The current flag values serve as defaults, so an absent key leaves each flag
                    ' unchanged. CBool parses the "True"/"False" strings written by Save.
                    Settings.bExpandTheList = CBool(.Load(String.Format("{0}.Form.ExpandtheList", prefix), Settings.bExpandTheList.ToString))
                    Settings.bDontShowMsgBoxAgain = CBool(.Load(String.Format("{0}.Form.DontShowMsgBoxAgain", prefix), Settings.bDontShowMsgBoxAgain.ToString))
                End With
            Case Enums.EventName.FileStreamSaving
                With CType(e.e, FileStreamSavingEventArgs)
                    ' The save path mirrors the load rule: bounds with any non-positive component
                    ' are not written at all, while both flags are always saved.
                    If Settings.DialogBounds.X > 0 Then
                        If Settings.DialogBounds.Y > 0 Then
                            If Settings.DialogBounds.Width > 0 Then
                                If Settings.DialogBounds.Height > 0 Then
                                    .Save(String.Format("{0}.Form.X", prefix), CStr(Settings.DialogBounds.X))
                                    .Save(String.Format("{0}.Form.Y", prefix), CStr(Settings.DialogBounds.Y))
                                    .Save(String.Format("{0}.Form.Width", prefix), CStr(Settings.DialogBounds.Width))
                                    .Save(String.Format("{0}.Form.Height", prefix), CStr(Settings.DialogBounds.Height))
                                End If
                            End If
                        End If
                    End If
                    .Save(String.Format("{0}.Form.ExpandtheList", prefix), Settings.bExpandTheList.ToString)
                    .Save(String.Format("{0}.Form.DontShowMsgBoxAgain", prefix), Settings.bDontShowMsgBoxAgain.ToString)
                End With
        End Select
    End Sub

#Region "Aktion"

    ''' <summary>
    ''' Dispatches on the resolved PyrTask, not the raw setting. It returns DialogResult.None for
    ''' any task no branch handles, and in that case RunFunction shows no dialog.
    ''' </summary>
    Protected Overridable Function RunFunctionByMyPyrTask() As DialogResult
        Dim dlgresult As DialogResult = DialogResult.None

        Select Case PyrTask

            Case Py.PyrTask.BackupCollection, Py.PyrTask.RestoreCollection, Py.PyrTask.DeleteCollection, Py.PyrTask.PrintCollection
                ' Collection tasks need the presented object to be a device collection; otherwise
                ' DeviceCollectionRequired is thrown before anything runs.
                If Not Presentation.PresentedObjectIsDeviceCollection Then
                    Throw New Exceptions.Exceptions.DeviceCollectionRequired()
                End If
                Select Case PyrTask
                    Case Py.PyrTask.BackupCollection
                        Presentation.PresentedDeviceCollection.BackupPyrs(True, _autoresetevent)
                        dlgresult = DialogResult.OK
                    Case Py.PyrTask.RestoreCollection
                        Presentation.PresentedDeviceCollection.RestorePyrs(True, _autoresetevent)
                        dlgresult = DialogResult.OK
                    Case Py.PyrTask.DeleteCollection
                        Presentation.PresentedDeviceCollection.DeletePyrs(True, _autoresetevent)
                        dlgresult = DialogResult.OK
                    Case Py.PyrTask.PrintCollection
                        Presentation.PresentedDeviceCollection.PrintPyrs(True, _autoresetevent)
                        dlgresult = DialogResult.OK
                End Select

            Case Else
                ' Every non-collection task, including Undefined, needs a source object, or
                ' NoSourceObjectSelected is thrown.
                Dim sourcePy = Presentation.PresentedSourceObject
                If sourcePy Is Nothing Then
                    Throw New Exceptions.Exceptions.NoSourceObjectSelected
                Else
                    ' This reads the raw Settings.bShowdialog, not the bShowDialog property.
                    ' Without a dialog, the last used file is cleared first, so the task call
                    ' receives an empty path.
                    If Not Settings.bShowdialog Then
                        sourcePy.LastUsedPyrFile = ""
                    End If
                    Select Case PyrTask
                        Case Py.PyrTask.Backup, Py.PyrTask.BackupAs, Py.PyrTask.Restore, Py.PyrTask.RestoreAs, Py.PyrTask.Print, Py.PyrTask.Delete,
                             Py.PyrTask.BackupAuto, Py.PyrTask.RestoreAuto, Py.PyrTask.DeleteBackupAuto, Py.PyrTask.PrintBackupAuto
                            ' The listed per-object tasks all go through RunPyrTask. Tasks not
                            ' listed in this Select, such as PrintAs or DeleteAs, leave dlgresult
                            ' at None.
                            dlgresult = sourcePy.RunPyrTask(PyrTask, sourcePy.LastUsedPyrFile, Settings.bShowdialog, True, _autoresetevent)
                        Case Py.PyrTask.LoadPyrFile
                            dlgresult = sourcePy.LoadPyrAuto(sourcePy.LastUsedPyrFile, Settings.bShowdialog, True, _autoresetevent)
                        Case Py.PyrTask.SavePyrFile
                            dlgresult = sourcePy.SavePyrAuto(sourcePy.LastUsedPyrFile, Settings.bShowdialog, True, _autoresetevent)
                        Case Py.PyrTask.DeletePyrFile
                            dlgresult = sourcePy.DeletePyrAuto(sourcePy.LastUsedPyrFile, Settings.bShowdialog, True, _autoresetevent)
                        Case Py.PyrTask.PrintPyrFile
                            dlgresult = sourcePy.PrintPyrAuto(sourcePy.LastUsedPyrFile, Settings.bShowdialog, True, _autoresetevent)
                    End Select
                End If

        End Select

        Return dlgresult
    End Function


    Protected Overrides ReadOnly Property IsEnabled As Boolean
        Get
            ' Without a presentation the button is disabled; otherwise it follows the
            ' presentation's visibility for pyr tasks.
            If Presentation Is Nothing Then Return False
            Return Presentation.IsVisibleForPyr
        End Get
    End Property
#End Region

#Region "Text"
    Private Sub DevicePyrTaskButton_PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.PresentationSourceObjectRaiseEvent

        Select Case e.EventName

            Case Enums.EventName.Deserialized, Enums.EventName.AfterSerialized, Enums.EventName.BeforeDeserialization,
                  Enums.EventName.LoadCompleted, Enums.EventName.SaveCompleted, Enums.EventName.ReloadCompleted,
                  Enums.EventName.BackupCompleted

                ' On a worker thread, the refresh is marshalled to the UI thread. If the handle
                ' does not exist yet, the event is dropped rather than invoked.
                If Me.InvokeRequired Then
                    If Me.IsHandleCreated Then
                        Me.Invoke(New ThreadStart(AddressOf RefreshButtonText))
                    End If
                    Return
                End If
                RefreshButtonText()

            Case Enums.EventName.FileStreamLoading, Enums.EventName.FileStreamSaving

                ' File-stream events carry the load or save arguments used to persist the dialog
                ' bounds and flags.
                OnFileStreaming(e)

            ' These events are recognised but cause no action on the button.
            Case Enums.EventName.DeviceCollectionChanged, Enums.EventName.PresentationSourceObjectChanged,
                Enums.EventName.PresentationTaskChanged, Enums.EventName.PropertyChanged

        End Select


    End Sub

    Private Sub RefreshButtonText()
        ' A stored user text fixes the caption, so no refresh is needed. Otherwise Invalidate
        ' repaints the button so it shows the freshly computed caption.
        If bUserTextEnabled Then
            Return
        End If
        Invalidate()

    End Sub

    ''' <summary>
    ''' This flag is true only while MyBase.Text is being assigned; during that time the getter
    ''' returns the stored text instead of computing one.
    ''' </summary>
    Private _bchangingtext As Boolean = False
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Overrides Property Text() As String
        Get
            If _bchangingtext Then Return MyBase.Text
            If bUserTextEnabled Then Return MyBase.Text
            Dim s, t, u, p As String
            Select Case PyrTask
                Case Py.PyrTask.Undefined
                    Return String.Format("{0}.Settings.PyrTask={1}", Name, PyrTask.ToString)
                Case Else
                    s = Nothing
                    t = Nothing
                    u = "{0}" & vbCrLf & "{1}"
                    p = Nothing
                    Select Case PyrTask
                        Case Py.PyrTask.Backup, Py.PyrTask.BackupAs, Py.PyrTask.SavePyrFile, Py.PyrTask.BackupCollection, Py.PyrTask.BackupAuto
                            s = "Backup"
                        Case Py.PyrTask.Restore, Py.PyrTask.RestoreAs, Py.PyrTask.LoadPyrFile, Py.PyrTask.RestoreCollection, Py.PyrTask.RestoreAuto
                            s = "Restore"
                        Case Py.PyrTask.Print, Py.PyrTask.PrintAs, Py.PyrTask.PrintPyrFile, Py.PyrTask.PrintCollection, Py.PyrTask.PrintScan, Py.PyrTask.PrintBackupAuto
                            s = "Print"
                        Case Py.PyrTask.Delete, Py.PyrTask.DeleteAs, Py.PyrTask.DeletePyrFile, Py.PyrTask.DeleteCollection, Py.PyrTask.DeleteScan, Py.PyrTask.DeleteBackupAuto
                            s = "Delete"
                        Case Py.PyrTask.Undefined
                            s = "??"
                        ' Any resolved task not grouped above, for example None, throws
                        ' NotSupportedException from the getter.
                        Case Else
                            Throw New NotSupportedException
                    End Select
                    ' bShowDialog is false for Delete and Print tasks, so only the Backup and
                    ' Restore captions get the "as ..." or "from ..." line.
                    If bShowDialog Then
                        Select Case s.ToLower
                            Case "backup"
                                p = "as"
                            Case "restore"
                                p = "from"
                        End Select
                        u &= vbCrLf & String.Format("{0} ...", p)
                    End If
                    ' The object name t is read only while the button is enabled; otherwise the
                    ' shorter caption without a name is returned.
                    If IsEnabled Then
                        Select Case PyrTask
                            Case Py.PyrTask.BackupCollection, Py.PyrTask.RestoreCollection, Py.PyrTask.DeleteCollection, Py.PyrTask.PrintCollection
                                If Presentation.PresentedObjectIsDeviceCollection Then
                                    t = Presentation.DeviceCollection.ToString
                                End If
                            Case Else
                                If Not Presentation.PresentedSourceObject Is Nothing Then
                                    t = Presentation.PresentedSourceObject.ToString
                                End If
                        End Select
                    End If
                    If t Is Nothing Then
                        If bShowDialog Then
                            Return String.Format("{0} {1} ...", s, p)
                        Else
                            Return String.Format("{0}", s)
                        End If
                    Else
                        Return String.Format(u, s, t)
                    End If
            End Select
        End Get
        Set(value As String)

            ' Values starting with the class name, compared case-insensitively (for example
            ' "DevicePyrTaskButton1"), are ignored, so the computed caption survives. Any other
            ' value is stored, and a non-empty one switches the button to user text.
            If value Is Nothing OrElse Not value.ToLower.StartsWith(Me.GetType.Name.ToLower) Then
                If MyBase.Text <> value Then
                    Try
                        ' The flag is raised around the base assignment and reset in Finally, so a
                        ' failing assignment cannot leave the getter stuck returning base text.
                        _bchangingtext = True
                        MyBase.Text = value
                    Finally
                        _bchangingtext = False
                    End Try
                End If
            End If
        End Set
    End Property
    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
    End Sub
    ''' <summary>
    ''' This is true when the base control holds non-empty text, which turns off the computed
    ''' caption.
    ''' </summary>
    Public ReadOnly Property bUserTextEnabled As Boolean
        <DebuggerNonUserCode>
        Get
            Return Not String.IsNullOrEmpty(MyBase.Text)
        End Get
    End Property
#End Region

#Region "properties"
    ''' <summary>
    ''' Maps scan tasks to concrete ones. When a selected device collection is presented, a scan
    ''' task becomes its collection variant; with any other presented object, it becomes the file
    ''' variant. For example, DeleteScan on a single device becomes DeletePyrFile. Without a
    ''' presented object, only BackupScan and RestoreScan are mapped, and every other task is
    ''' returned unchanged.
    ''' </summary>
    Protected ReadOnly Property PyrTask As Py.PyrTask
        <DebuggerNonUserCode>
        Get
            If PresentedObject Is Nothing Then
                Select Case Settings.PyrTask
                    ' die beiden können ohne Py aufgerufen werden zum binden der resourcen
                    Case Py.PyrTask.BackupScan
                        Return Py.PyrTask.BackupCollection
                    Case Py.PyrTask.RestoreScan
                        Return Py.PyrTask.RestoreCollection
                End Select

            Else
                Select Case Settings.PyrTask
                    Case Py.PyrTask.BackupScan, Py.PyrTask.RestoreScan, Py.PyrTask.PrintScan, Py.PyrTask.DeleteScan

                        If Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected Then
                            Select Case Settings.PyrTask
                                Case Py.PyrTask.BackupScan
                                    Return Py.PyrTask.BackupCollection
                                Case Py.PyrTask.RestoreScan
                                    Return Py.PyrTask.RestoreCollection
                                Case Py.PyrTask.DeleteScan
                                    Return Py.PyrTask.DeleteCollection
                                Case Py.PyrTask.PrintScan
                                    Return Py.PyrTask.PrintCollection
                            End Select
                        End If
                        Select Case Settings.PyrTask
                            Case Py.PyrTask.BackupScan
                                Return Py.PyrTask.SavePyrFile
                            Case Py.PyrTask.RestoreScan
                                Return Py.PyrTask.LoadPyrFile
                            Case Py.PyrTask.DeleteScan
                                Return Py.PyrTask.DeletePyrFile
                            Case Py.PyrTask.PrintScan
                                Return Py.PyrTask.PrintPyrFile
                        End Select
                End Select
            End If
            Return Settings.PyrTask
        End Get
    End Property

    Public Property bShowDialog As Boolean
        Get
            ' The getter returns false without a presentation or settings. It also returns false
            ' when a selected collection is presented with a collection or scan task, and for any
            ' resolved task whose name starts with Delete or Print. Only otherwise does it return
            ' the stored flag.
            If Presentation Is Nothing Then Return False
            If Settings Is Nothing Then Return False
            If Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected AndAlso
                Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected Then

                Select Case Settings.PyrTask
                    Case Py.PyrTask.BackupCollection, Py.PyrTask.RestoreCollection, Py.PyrTask.DeleteCollection, Py.PyrTask.PrintCollection,
                     Py.PyrTask.BackupScan, Py.PyrTask.RestoreScan, Py.PyrTask.DeleteScan, Py.PyrTask.PrintScan

                        Return False
                End Select
            End If
            If PyrTask.ToString.ToLower.StartsWith("delete") OrElse PyrTask.ToString.ToLower.StartsWith("print") Then Return False
            Return Settings.bShowdialog
        End Get
        Set(value As Boolean)
            ' The setter ignores the value in the same cases in which the getter forces false, so
            ' the stored flag keeps its old value there.
            If Presentation Is Nothing Then Return
            If Settings Is Nothing Then Return
            If Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected AndAlso
                Presentation.PresentedObjectIsDeviceCollection AndAlso Presentation.PresentedDeviceCollection.Selected Then

                Select Case Settings.PyrTask
                    Case Py.PyrTask.BackupCollection, Py.PyrTask.RestoreCollection, Py.PyrTask.DeleteCollection, Py.PyrTask.PrintCollection,
                         Py.PyrTask.BackupScan, Py.PyrTask.RestoreScan, Py.PyrTask.DeleteScan, Py.PyrTask.PrintScan
                        Return
                End Select

            End If
            If PyrTask.ToString.ToLower.StartsWith("delete") Then Return
            If PyrTask.ToString.ToLower.StartsWith("print") Then Return
            Settings.bShowdialog = value
        End Set

    End Property
#End Region

End Class

''' <summary>
''' A link label that shows the folder of the presentation's last used pyr file, updates it on
''' source-object events, and opens the folder when clicked.
''' </summary>
Public Class DevicePyrLastUsedFileLabel
    Inherits DeviceLinkLabelBase

    Sub New()
        Me.New(Nothing)
    End Sub
    Sub New(py As Py)
        ' The presentation is created for this control, with the optional Py as its source.
        Presentation = New DevicePresentation(Me, py, Nothing)
    End Sub

    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        ' The label counts as visible whenever a presentation exists.
        value = Presentation IsNot Nothing
    End Sub
    Private Sub _presentation_SourceObjectRaisingEvent(e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent
        ' The event is re-raised on the UI thread through Invoke; the handler's own signature
        ' serves as the callback.
        If Me.InvokeRequired Then
            Me.Invoke(New WaitCallback(AddressOf _presentation_SourceObjectRaisingEvent), e)
            Return
        End If
        Select Case e.EventName
            Case Enums.EventName.BeforeDeserialization
                Me.Text = "LOADING ..."
            Case Enums.EventName.AfterSerialized
                Me.Text = ""
            Case Else
                ' For every other event, the text shows the directory, and the link is enabled
                ' only while the file exists on disk.
                Me.Text = LastUsedPyrFileDirectory
                Me.Enabled = IO.File.Exists(LastUsedPyrFile)
        End Select
    End Sub
    Private Sub DevicePyrLastUsedFileLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Me.LinkClicked
        Try
            ' Failures, including the empty path returned when no file exists, are passed to
            ' Presentation.HandleException instead of propagating.
            Process.Start(LastUsedPyrFileDirectory)
        Catch ex As Exception
            Presentation.HandleException(ex)
        End Try
    End Sub

    Public Overridable ReadOnly Property LastUsedPyrFile As String
        Get
            If Presentation Is Nothing Then
                Return ""
            End If
            Return Presentation.LastUsedPyrFile
        End Get
    End Property
    ''' <summary>
    ''' Returns "" unless the last used file currently exists, so a stale path shows nothing.
    ''' </summary>
    Public Overridable ReadOnly Property LastUsedPyrFileDirectory As String
        Get
            If Presentation Is Nothing Then Return ""
            If IO.File.Exists(Presentation.LastUsedPyrFile) Then
                Return IO.Path.GetDirectoryName(Presentation.LastUsedPyrFile)
            End If
            Return ""
        End Get

    End Property

End Class

''' <summary>
''' ToolboxItem(False) keeps this container out of the designer toolbox. Each instance uses a
''' DeviceParameterDisplay as the control it hosts.
''' </summary>
<ComponentModel.ToolboxItem(False)>
Public Class DeviceParameterDisplays
    Inherits DeviceContainerDAQ
    Sub New()
        Me.New(Nothing)
    End Sub
    Sub New(py As Py)
        MyBase.New(py, New DeviceParameterDisplay)
    End Sub


    ''' <summary>
    ''' The base initialisation runs first, and then white background and grid insertion mode are
    ''' applied on top of it.
    ''' </summary>
    Protected Overrides Sub ctr()
        MyBase.ctr()
        Me.BackColor = Color.White
        InsertControlMode = Forms.Settings.DeviceContainerHostInsertControlMode.Grid
    End Sub

End Class

End Namespace
