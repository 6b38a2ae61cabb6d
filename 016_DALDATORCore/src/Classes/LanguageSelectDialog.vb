' A modal dialog that lists the languages of a language manager as clickable labels and returns
' the one the user picks, or Nothing when the user closes it instead. Each ShowDialog call
' rebuilds the labels, attaches one shared Click handler to every panel control, shows the form
' modally, and then detaches the handler again. Button_Click stores the choice in
' _UserSelectedLanguage and closes the form, and ShowDialog returns that field once the modal loop
' ends. The Paint handler fills the client area with a vertical gradient and draws a border.
Namespace Classes
Public Class LanguageSelectDialog
    Inherits Form

#Region "Declarations"

    Friend _ToolTip As ToolTip
    Friend _UserSelectedLanguage As INTERFACEs.ILanguage
    ''' <summary>
    ''' Blue at alpha 30, shared by the gradient's top colour and the border pen.
    ''' </summary>
    Friend _ColorBlue As Color = Color.FromArgb(30, Color.Blue)

#End Region 'Declarations

#Region "New"

    Public Sub New()
        InitializeComponent()
        Me.BackColor = Color.White
        Basics.InitToolTip(Me._ToolTip)
    End Sub

#End Region 'New

#Region "ShowDialog"

    Public Function ShowDialog(ByVal languageManager As INTERFACEs.ILanguageManager) As INTERFACEs.ILanguage
        ' Reset so that closing the dialog without a pick never returns the result of an earlier
        ' call.
        Me._UserSelectedLanguage = Nothing
        If languageManager Is Nothing Then Throw New ExNullParamException("languageManager")
        ' The close tooltip is translated through the "english" language when the manager has one;
        ' otherwise it stays "Close".
        Dim language As INTERFACEs.ILanguage = languageManager.Language("english")
        Dim toolTipText As String = "Close"
        If language IsNot Nothing Then toolTipText = language.Get(Enums.Translate.Close, toolTipText)
        Me._ToolTip.SetToolTip(Me.Button_Close, toolTipText)

        ' Labels from an earlier call are disposed, which also removes them from the panel.
        For j As Integer = Me.Panel1.Controls.Count - 1 To 0 Step -1
            If TypeOf Me.Panel1.Controls(j) Is LanguageLabel Then Me.Panel1.Controls(j).Dispose()
        Next

        ' Each label is docked Top and added from the last language to the first, so WinForms
        ' stacks them with Languages(0) at the top.
        For i As Integer = languageManager.Languages.Count - 1 To 0 Step -1
            Me.Panel1.Controls.Add(New LanguageLabel(languageManager.Languages(i)))
            With Me.Panel1.Controls(Me.Panel1.Controls.Count - 1)
                .Dock = DockStyle.Top
            End With
        Next
        Dim ctrl As Control
        ' Every panel control gets the handler, not only the labels; any other control falls to
        ' the Else branch and yields Nothing.
        For Each ctrl In Me.Panel1.Controls
            AddHandler ctrl.Click, AddressOf Button_Click
        Next

        ' This blocks until Button_Click calls Close or the user closes the window.
        MyBase.ShowDialog()


        ' Removing the handlers keeps labels or other controls that survive into a later call from
        ' being subscribed twice.
        For Each ctrl In Me.Panel1.Controls
            RemoveHandler ctrl.Click, AddressOf Button_Click
        Next

        Return Me._UserSelectedLanguage
    End Function

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        ' The name is read late-bound, and the close button is matched first so that it always
        ' gives Nothing.
        Dim name As Object = sender.Name
        If name = Me.Button_Close.Name Then
            Me._UserSelectedLanguage = Nothing
        ElseIf TypeOf sender Is LanguageLabel Then
            Me._UserSelectedLanguage = DirectCast(sender, LanguageLabel).Langauge
        Else
            Me._UserSelectedLanguage = Nothing
        End If
        Me.Close()
    End Sub

#End Region 'ShowDialog

#Region "BackgroundGradient"

    Private Sub LanguageDialog_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me._ColorBlue, Color.White, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            Using pen As New Pen(Me._ColorBlue)
                e.Graphics.FillRectangle(brush, Me.ClientRectangle)
                ' Width - 1 and Height - 1 keep the right and bottom border lines inside the
                ' client area.
                e.Graphics.DrawRectangle( _
                    pen, _
                    Me.ClientRectangle.X, _
                    Me.ClientRectangle.Y, _
                    Me.ClientRectangle.Width - 1, _
                    Me.ClientRectangle.Height - 1 _
                    )
            End Using
        End Using
    End Sub

#End Region 'BackgroundGradient

End Class
End Namespace
