' Builds a modal dialog in code: a wrapping message label, a check box seeded from dontshowagain
' and a row of buttons picked from buttons, then returns the result and writes the check box state
' back through the ByRef argument.
Namespace DALDATOR.Devices.Forms
''' <summary>
''' A message box with a "Don't show this message again" check box; its state comes back through
''' dontshowagain.
''' </summary>
Friend NotInheritable Class CheckMessageBox
    Public Shared Function Show(text As String, ByRef dontshowagain As Boolean, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultbutton As MessageBoxDefaultButton) As DialogResult
        Using f As New Form With {.Text = caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                  .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
            Dim panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(10)}
            Dim msg As New Label With {.Text = text, .AutoSize = True, .MaximumSize = New Size(400, 0)}
            ' Any icon other than Question shows the Information icon; the left padding of 40
            ' keeps the text clear of the image.
            If icon <> MessageBoxIcon.None Then msg.Image = If(icon = MessageBoxIcon.Question, SystemIcons.Question, SystemIcons.Information).ToBitmap() : msg.ImageAlign = ContentAlignment.MiddleLeft : msg.Padding = New Padding(40, 8, 0, 8)
            Dim check As New CheckBox With {.Text = "Don't show this message again", .AutoSize = True, .Checked = dontshowagain}
            Dim row As New FlowLayoutPanel With {.AutoSize = True}
            ' YesNo and OKCancel each give two buttons; every other value gives a single OK
            ' button.
            For Each r In If(buttons = MessageBoxButtons.YesNo, {DialogResult.Yes, DialogResult.No}, If(buttons = MessageBoxButtons.OKCancel, {DialogResult.OK, DialogResult.Cancel}, {DialogResult.OK}))
                row.Controls.Add(New Button With {.Text = r.ToString, .DialogResult = r})
            Next
            panel.Controls.AddRange({msg, check, row})
            f.Controls.Add(panel)
            ' MessageBoxDefaultButton steps by &H100, so Button2 (&H100) gives index 1; the index
            ' is clamped to the last button, so Button3 with OK alone gives 0.
            f.AcceptButton = CType(row.Controls(Math.Min(CInt(defaultbutton) \ &H100, row.Controls.Count - 1)), Button)
            Dim ret As DialogResult = f.ShowDialog()
            ' Read after the dialog closes but before Using disposes the form, whichever button
            ' was used.
            dontshowagain = check.Checked
            Return ret
        End Using
    End Function
End Class
End Namespace
