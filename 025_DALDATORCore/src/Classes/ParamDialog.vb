Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Public Class ParamDialog

    Public Sub New(paramPanel As IParamPanel)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.AcceptButton = Nothing
        ' Escape clicks this hidden button, which closes the dialog with Cancel.
        Me.CancelButton = Button_close

        'hide closure button, because should be done by the control
        Button_close.Location = New Point(-1000, -1000)
        'set param panel
        _paramPanel = paramPanel
        'add the param panel as a control, because the param panel is NO control
        _paramPanel.ToControl.Dock = DockStyle.Fill
        ' Dispose clears this Parent again, so the panel's control is not disposed along with the
        ' form.
        _paramPanel.ToControl.Parent = Me
    End Sub

    Private Sub Button_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_close.Click
       Try
            If (sender Is Me.Button_close) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
       Catch ex As Exception
          DALDATOR.Core.SdkLogger.LogError(ex)
       End Try
   End Sub
End Class
End Namespace
