''' <summary>
''' Wraps an embedded User3ColorPalette in a topmost dialog and re-raises its color-array change as
''' this dialog's own event. Accept and Ok raise the event, then Ok closes with an OK result; Cancel
''' closes with a Cancel result. A palette change is forwarded only while the dialog is hidden, and
''' ColorByteArray reads straight from the embedded palette.
''' </summary>
Public Class User3ColorPaletteDialog

#Region "Declarations"
    Public Event _EColorByteArrayChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Load"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.User3ColorPalette1.RadioButton_Schema1.Visible = False
        Me.User3ColorPalette1.RadioButton_Schema2.Visible = False

        Me.TopMost = True

    End Sub
#End Region

#Region "OnButtonClick"
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    Button_Ok.Click, Button_Cancel.Click, Button_Accept.Click, User3ColorPalette1._EColorByteArrayChanged
        ' Branches are chosen by comparing control Names through a late-bound sender, so renaming
        ' a control in the designer changes which branch runs.
        Select Case sender.Name
            Case User3ColorPalette1.Name
                ' While the dialog is visible, palette changes are not forwarded, so listeners
                ' only hear of them through Accept or Ok.
                If Me.Visible Then
                Else
                    Me.OnColorByteArrayChanged(e)
                End If
            Case Button_Accept.Name, Button_Ok.Name
                Me.OnColorByteArrayChanged(e)
                Select Case sender.Name
                    Case Button_Ok.Name
                        Me.DialogResult = Windows.Forms.DialogResult.OK

                        Me.Close()
                End Select
            Case Button_Cancel.Name
                ' Cancel never raises the change event.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
        End Select
    End Sub
#End Region

#Region "OnEvents"
    Protected Overridable Sub OnColorByteArrayChanged(ByVal e As System.EventArgs)
        RaiseEvent _EColorByteArrayChanged(Me, e)
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property ColorByteArray() As Byte(,)
        Get
            Return Me.User3ColorPalette1.ColorByteArray()
        End Get
    End Property
    Public ReadOnly Property User3ColorPalette() As User3ColorPalette
        Get
            Return Me.User3ColorPalette1
        End Get
    End Property
#End Region
End Class
