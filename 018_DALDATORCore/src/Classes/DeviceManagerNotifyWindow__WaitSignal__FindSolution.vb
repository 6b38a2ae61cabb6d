' Shows a "please wait" notice while the device manager runs a find-solution search. When a search
' begins, the class sets localized captions and the selection UI on the shared message-box fields,
' fills the selection on the UI thread and asks the user. If the user confirms a non-empty
' selection, the run's ID goes into _id and the window reports itself shown; otherwise the run is
' cancelled through its event args. The matching end event clears _id and resets the selection.
' _id is the shared state: Nothing means idle, and while it is set, later begin events are
' ignored.
#Region " Imports "
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
#End Region '{Imports}

Namespace Classes
Partial Class DeviceManagerNotifyWindow__WaitSignal__FindSolution
    Inherits DeviceManagerNotifyWindow__WaitSignal__base

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive this device manager's FindSolutionBegin
    ''' and FindSolutionEnd events; Dispose sets it back to Nothing.
    ''' </summary>
    Friend WithEvents _deviceManager As IDeviceManager
    ''' <summary>
    ''' Created in the constructor and disposed in Dispose; during the prompt it is also handed to
    ''' DeviceManagerNotifyWindow__MessageBox._ui.
    ''' </summary>
    Friend _ui As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection

#Region " Vars "
    ''' <summary>
    ''' ID of the find-solution run being waited for, or Nothing when idle; it gates both handlers
    ''' and drives Shown.
    ''' </summary>
    Dim _id As String

#End Region '{Vars}
    Public Sub New(ByVal parent As Control, ByVal deviceManager As IDeviceManager)
        MyBase.New(parent, deviceManager)
        Me._deviceManager = deviceManager

        Me._ui = New DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection

        ' The fields are assigned before this runs and _id is still Nothing, so Shown reads False.
        Me.setState()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        ' You must set free all unmanaged resources...
        Me._ui.Dispose()
        Me._deviceManager = Nothing
    End Sub

    Private Function _ui_accept(ByVal ui As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection) As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection.selectionInfo
        Return ui.acceptCheckedState
    End Function
    Private Sub _ui_init(ByVal ui As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection, ByVal e As TFindSolutionEventArgs)
        ui.initUi(e)
    End Sub
    Private Sub _ui_reset(ByVal ui As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection)
        ui.resetCheckedState()
    End Sub

#Region " DeviceManager "
    Private Sub _deviceManager__FindSolutionBegin(ByVal sender As Object, ByVal e As TFindSolutionEventArgs) Handles _deviceManager._FindSolutionBegin
        If Me.invokable Then
            ' A begin event that arrives while a run is already recorded is ignored, so the first
            ' run's ID is kept.
            If Me._id Is Nothing Then

                Dim text_cont As String = "Continue"
                Dim text_cancel As String = "Cancel"
                ' The default info text comes from the common table; when a language is set, it
                ' overrides this text and both button captions.
                Dim info As String = DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.Get(TranslateDeviceManager.ConnectUsbToInstall, Nothing)

                If Not Me._deviceManager.Language Is Nothing Then
                    text_cont = Me._deviceManager.Language.Get(TranslateDeviceManager.Msg_Continue, text_cont)
                    text_cancel = Me._deviceManager.Language.Get(TranslateDeviceManager.Cancel, text_cancel)
                    info = Me._deviceManager.Language.Get(TranslateDeviceManager.ConnectUsbToInstall, info)
                End If

                ' {0} becomes a line break and {1} becomes the quoted continue caption, so a
                ' template like "Connect{0}then press {1}" turns into two lines ending in
                ' "Continue" in quotes.
                info = String.Format(info, vbCrLf, """" & text_cont & """")

                ' These fields are set on the class itself before the prompt, so the message box
                ' can use these captions and show the selection UI.
                DeviceManagerNotifyWindow__MessageBox._msgYes = text_cont
                DeviceManagerNotifyWindow__MessageBox._msgNo = text_cancel
                DeviceManagerNotifyWindow__MessageBox._ui = Me._ui

                ' Invoke runs the init on the UI thread before the prompt, so the selection shows
                ' this event's data.
                Me.Invoke(Sub() Me._ui_init(Me._ui, e))

                ' Any result other than No goes on to read the selection.
                If Me._deviceManager.ForceShowMessage(info, MsgBoxStyle.Information, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.No Then

                    Dim selection As DeviceManagerNotifyWindow__WaitSignal__FindSolution__selection.selectionInfo = Me.Invoke(Function() Me._ui_accept(Me._ui))

                    ' An empty selection counts as a cancel: the user sees the cancel caption, and
                    ' the code then falls through to cancel the run.
                    If selection.Count = 0 Then
                        Me._deviceManager.ForceShowMessage(text_cancel & "!", MsgBoxStyle.OkOnly)
                    Else

                        DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.waitSignal, "WAIT...                  >>" & e.T.ToString & "  id=" & e.ID)

                        ' The ID is recorded before setState so that Shown is already True; the
                        ' Return skips the cancellation below.
                        Me._id = e.ID
                        Me.setState()

                        Return
                    End If
                End If

                ' This is reached on No or on an empty selection. The run is cancelled through the
                ' event args, and the checked state is cleared on the UI thread.
                e.Cancel = True

                Me.Invoke(Sub()
                              Me._ui_reset(Me._ui)
                          End Sub)
            End If
        End If
    End Sub
    Private Sub _deviceManager__FindSolutionEnd(ByVal sender As Object, ByVal e As TFindSolutionEventArgs) Handles _deviceManager._FindSolutionEnd
        If Not Me._id Is Nothing Then
            If Me.invokable Then
                ' An end event for any other run leaves the window waiting.
                If e.ID Is Me._id Then

                    DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.waitSignal, "WAIT  end                >>" & e.T.ToString & "  id=" & e.ID)

                    ' _id is cleared before setState so that Shown is False again.
                    Me._id = Nothing

                    Me.setState()

                    Me.Invoke(Sub()
                                  Me._ui_reset(Me._ui)
                              End Sub)
                End If
            End If
        End If
    End Sub
#End Region '{DeviceManager}

    Public Overrides Sub OnShowing()
        MyBase.OnShowing()
        Dim str_startd As String = "Troubleshoot started"
        Dim str_pleaseWait As String = "Please wait"

        If Not Me.DeviceManager__lng Is Nothing Then
            If Not Me.DeviceManager__lng.Language Is Nothing Then
                str_startd = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.SolutionStarted, str_startd)
                str_pleaseWait = Me.DeviceManager__lng.Language.Get(TranslateDeviceManager.PleaseWait, str_pleaseWait)
            End If
        End If

        ' With no translations this gives "Troubleshoot started. Please wait..".
        Me._label.Text = String.Format("{0}. {1}..", str_startd, str_pleaseWait)
    End Sub

    Public Overrides Sub OnHiding()
        MyBase.OnHiding()
    End Sub
    Public Overrides ReadOnly Property Shown() As Boolean
        Get
            ' True exactly while a run ID is recorded.
            Return Not (Me._id Is Nothing)
        End Get
    End Property
End Class
End Namespace
