' A self-sizing label driven by a DevicePresentation that sets text through Helper_SetParentText
' as source events arrive. Text is cleared when a file closes, a cancel completes, or a save
' begins while waiting on the file stream. It is set to the presented object's string after port,
' settings, load or reinitialise events, but only when a Py is presented.
Namespace DALDATOR.Devices.Forms

<System.Diagnostics.DebuggerDisplay("{ToString}")> _
<System.Drawing.ToolboxBitmapAttribute(GetType(Label))> _
Public Class DeviceNameLabel
    Inherits DALDATOR.Devices.Forms.DeviceLabelBase


#Region " Device Presentation "

    Public Overrides Function ToString() As String
        Return String.Format("{0}", Me.Name)
    End Function
#End Region

    Public Sub New()
        ' The parameterless form passes Nothing as the Py, so no device is presented until one is
        ' assigned.
        Me.New(Nothing)
    End Sub
    Public Sub New(ByVal py As Py)
        Me.Presentation = New DALDATOR.Devices.Forms.DevicePresentation(Me, py, Nothing)
        MyBase.AutoSize = True
    End Sub

    Private Sub _presentation_SetVisible(ByRef value As String, ByVal e As System.EventArgs) Handles _presentation.SetVisible
        ' IsVisible is converted to its string form for the ByRef value.
        value = Me.Presentation.IsVisible
    End Sub

    Private Sub _presentation_SourceObjectRaisingEvent(ByVal e As RaiseEventArgs) Handles _presentation.SourceObjectRaisingEvent

        ' While hidden, every source event is ignored and the text is left unchanged.
        If Me.Presentation.IsVisible = False Then Exit Sub

        Select Case e.EventName

            Case Enums.EventName.FileCloseEnd, Enums.EventName.FileCancelComplete
                Me.Presentation.Helper_SetParentText(String.Empty)

            Case Enums.EventName.FileSaveBegin

                ' This cast chain requires e.e to be a FileSaveBeginEventArgs; any other save
                ' reason leaves the text as it is.
                Select Case CType(CType(e.e, FileSaveBeginEventArgs), FileSaveEventArgs).Reason
                    Case FileSaveReason.WaitFileStream
                        Me.Presentation.Helper_SetParentText(String.Empty)
                End Select

            Case DALDATOR.Devices.Enums.EventName.DevicePortChanging, _
                 DALDATOR.Devices.Enums.EventName.DeviceSettingsChanged, _
                 DALDATOR.Devices.Enums.EventName.FileLoadEnd, _
                 DALDATOR.Devices.Enums.EventName.FileReInitialised

                If Me.Presentation.PresentedObjectIsPy = False Then Exit Sub
                Me.Presentation.Helper_SetParentText(Me.Presentation.PresentedSourceObject.ToString)

        End Select


    End Sub

End Class
End Namespace
