Option Strict On
Option Explicit On
Option Infer Off


Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace Classes
''' <summary>
''' Enthält eine Kappsel um die ursprüngliche MessageBox plus die Option 
''' einen Haken hinzumachen und die Abfrage evntl. zuunterdrücken.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class CheckMessageBox
    Inherits Form

    ''' <summary>
    ''' This is shared across all calls. Setting either this field or Langauge affects every later
    ''' dialog that does not pass its own language.
    ''' </summary>
    Public Shared _language As ILanguage


#Region "Eigenschaften"
    Public Shared Property Langauge() As ILanguage

        Get
            Return _language
        End Get
        Set(ByVal value As ILanguage)
            _language = value
        End Set
    End Property

#End Region


#Region "Operators"
    ''' <summary>
    ''' This only builds the designer controls. Text, buttons, icon and size are all set by the
    ''' shared Show methods.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
#End Region

#Region "Inetrn"

#Region "Show Members"

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text an
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean) As DialogResult
        ' A Nothing owner is passed on to ShowDialog, which then picks the owner window itself.
        Return Show(Nothing, text, dontShowAgaing)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und einem Titel (caption) an
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption) sowie die gegebenen buttons an
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption, buttons)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons und Messageboxicon (icon) an
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption, buttons, icon)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons, Messageboxicon (icon) sowie der gegebenen Defaultbutton an
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <param name="defaultButton">Untersten Button markieren</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption, buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons, Messageboxicon (icon) sowie der gegebenen Defaultbutton an
    ''' und ermöglicht eine Änderung der Schriftart.
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <param name="defaultButton">Untersten Button markieren</param>
    ''' <param name="font">Schriftart</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption, buttons, icon, defaultButton, font)
    End Function

    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font, ByVal lng As ILanguage) As DialogResult
        Return Show(Nothing, text, dontShowAgaing, caption, buttons, icon, defaultButton, font, lng)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text an.
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean) As DialogResult
        ' The owner chain fills in the defaults step by step: empty caption, OK, no icon, Button1,
        ' designer font, then the shared language.
        Return Show(owner, text, dontShowAgaing, String.Empty)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption) an.
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String) As DialogResult
        Return Show(owner, text, dontShowAgaing, caption, MessageBoxButtons.OK)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption) sowie die gegebenen Buttons an.
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Show(owner, text, dontShowAgaing, caption, buttons, MessageBoxIcon.None)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons und Messageboxicon (icon) an
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return Show(owner, text, dontShowAgaing, caption, buttons, icon, MessageBoxDefaultButton.Button1)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons, Messageboxicon (icon) sowie der gegebenen Defaultbutton an
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <param name="defaultButton">Untersten Button markieren</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return Show(owner, text, dontShowAgaing, caption, buttons, icon, defaultButton, Nothing)
    End Function

    ''' <summary>
    ''' Zeigt die MessageBox mit dem gegebenen Text und Titel (caption), Buttons, Messageboxicon (icon) sowie der gegebenen Defaultbutton an
    ''' und ermöglicht eine Änderung der Schriftart
    ''' </summary>
    ''' <param name="owner">Besitzer bzw. Eigentümer der MessageBox. Das neue Fenster wird diesem Fenster untergeordnet.</param>
    ''' <param name="text">Text</param>
    ''' <param name="caption">Titel der MessageBox</param>
    ''' <param name="buttons">Buttons</param>
    ''' <param name="icon">Icon bzw. Symbol-Bild der MessageBox</param>
    ''' <param name="defaultButton">Untersten Button markieren</param>
    ''' <param name="font">Schriftart</param>
    ''' <returns>Buttons</returns>
    ''' <remarks></remarks>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font) As DialogResult
        ' This is the only place the shared Langauge is read. Overloads that take lng use that
        ' value and ignore the shared one.
        Return Show(owner, text, dontShowAgaing, caption, buttons, icon, defaultButton, font, Langauge)
    End Function


    ''' <summary>
    ''' Every overload ends here. English texts are the defaults, the dialog is sized to the text,
    ''' and it is shown modally. dontShowAgaing goes both ways: it sets the checkbox in and returns
    ''' its state out.
    ''' </summary>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font, ByVal lng As ILanguage) As DialogResult
        ' Using disposes the form after ShowDialog returns. The result and the checkbox are read
        ' before End Using for that reason.
        Using msg As New CheckMessageBox
            Dim sDontShowAgain As String = "Don't show this message again"
            Dim sOk As String = "Ok"
            Dim sYes As String = "Yes"
            Dim sNo As String = "No"
            Dim sCancel As String = "Cancel"
            Dim sAbort As String = "Abort"
            Dim sRetry As String = "Retry"
            Dim sIgnore As String = "Ignore"

            ' Without a language object the English defaults stay. Otherwise each default is
            ' passed to lng.Get as the second argument next to its key.
            If (Not lng Is Nothing) Then
                sDontShowAgain = lng.Get(TransCheckMessageBox.DontShowAgain, sDontShowAgain)
                sOk = lng.Get(TransCheckMessageBox.Ok, sOk)
                sYes = lng.Get(TransCheckMessageBox.Yes, sYes)
                sNo = lng.Get(TransCheckMessageBox.No, sNo)
                sCancel = lng.Get(TransCheckMessageBox.Cancel, sCancel)
                sAbort = lng.Get(TransCheckMessageBox.Abort, sAbort)
                sRetry = lng.Get(TransCheckMessageBox.Retry, sRetry)
                sIgnore = lng.Get(TransCheckMessageBox.Ignore, sIgnore)
            End If

            ' The checkbox starts with the caller's value and is always visible.
            msg.CheckBox1.Checked = dontShowAgaing
            msg.CheckBox1.Visible = True
            msg.CheckBox1.Text = sDontShowAgain
            msg.Text = caption
            msg.Label_text.Text = text
            ' Kept for the sound played in Shown.
            msg._icon = icon
            ' Information, Error, Stop and Warning have the same values as Asterisk, Hand and
            ' Exclamation, so they are covered by these cases.
            Select Case icon
                Case MessageBoxIcon.Asterisk : msg.Label_icon.Image = My.Resources.msgAsterisk32
                Case MessageBoxIcon.Hand : msg.Label_icon.Image = My.Resources.msgError32
                Case MessageBoxIcon.Exclamation : msg.Label_icon.Image = My.Resources.msgExclamation32
                Case MessageBoxIcon.None : msg.Label_icon.Image = Nothing
                Case MessageBoxIcon.Question : msg.Label_icon.Image = My.Resources.msgQuestion32
            End Select
            ' Hiding the left-docked icon label lets the fill-docked text label take its width.
            msg.Label_icon.Visible = Not (msg.Label_icon.Image Is Nothing)


            msg._buttons = buttons
            ' The width of one button panel with zero height. Each subtraction below narrows the
            ' form by one panel for each hidden button and leaves the height alone. For OK only,
            ' two panels are hidden, so the form loses 2 × 92 = 184 pixels. This width is used for
            ' every hidden panel, whichever one it is.
            Dim nullGrosseSeite As New Size(msg.Panel_abort_yes_ok.Width, 0)
            Select Case buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    msg.Panel_abort_yes_ok.Visible = True
                    msg.Panel_retry_no.Visible = True
                    msg.Panel_cancel_ignore.Visible = True
                    ' The leading "&" makes the first letter of each caption the Alt access key.
                    msg.Button_abort_yes_ok.Text = "&" & sAbort
                    msg.Button_retry_no.Text = "&" & sRetry
                    msg.Button_cancel_ignore.Text = "&" & sIgnore
                Case MessageBoxButtons.OK
                    msg.Panel_abort_yes_ok.Visible = True
                    msg.Panel_retry_no.Visible = False
                    ' OK hides two panels, so the width is subtracted twice.
                    msg.Size = msg.Size - nullGrosseSeite
                    msg.Panel_cancel_ignore.Visible = False
                    msg.Size = msg.Size - nullGrosseSeite
                    msg.Button_abort_yes_ok.Text = "&" & sOk
                    ' Hidden buttons get empty text. Their panels are invisible anyway.
                    msg.Button_retry_no.Text = ""
                    msg.Button_cancel_ignore.Text = ""
                Case MessageBoxButtons.OKCancel
                    msg.Panel_abort_yes_ok.Visible = True
                    msg.Panel_retry_no.Visible = False
                    msg.Size = msg.Size - nullGrosseSeite
                    msg.Panel_cancel_ignore.Visible = True
                    msg.Button_abort_yes_ok.Text = "&" & sOk
                    msg.Button_retry_no.Text = ""
                    msg.Button_cancel_ignore.Text = "&" & sCancel
                Case MessageBoxButtons.RetryCancel
                    msg.Panel_abort_yes_ok.Visible = False
                    msg.Size = msg.Size - nullGrosseSeite
                    msg.Panel_retry_no.Visible = True
                    msg.Panel_cancel_ignore.Visible = True
                    msg.Button_abort_yes_ok.Text = ""
                    msg.Button_retry_no.Text = "&" & sRetry
                    msg.Button_cancel_ignore.Text = "&" & sCancel
                Case MessageBoxButtons.YesNo
                    msg.Panel_abort_yes_ok.Visible = True
                    msg.Panel_retry_no.Visible = True
                    msg.Panel_cancel_ignore.Visible = False
                    msg.Size = msg.Size - nullGrosseSeite
                    msg.Button_abort_yes_ok.Text = "&" & sYes
                    msg.Button_retry_no.Text = "&" & sNo
                    msg.Button_cancel_ignore.Text = ""
                Case MessageBoxButtons.YesNoCancel
                    msg.Panel_abort_yes_ok.Visible = True
                    msg.Panel_retry_no.Visible = True
                    msg.Panel_cancel_ignore.Visible = True
                    msg.Button_abort_yes_ok.Text = "&" & sYes
                    msg.Button_retry_no.Text = "&" & sNo
                    msg.Button_cancel_ignore.Text = "&" & sCancel
                ' Any value outside the six known combinations throws here, before the dialog is
                ' shown. Using still disposes the form.
                Case Else
                    Throw New System.ComponentModel.InvalidEnumArgumentException()
            End Select
            msg._defaultButton = defaultButton

            ' Nothing keeps the designer font.
            If font IsNot Nothing Then
                msg.Font = font
            End If

            ' The text is measured with msg.Font, so a caller's font has to be assigned before
            ' this line. grosseLabel is the label's current size minus its padding. With the
            ' designer values that is 424 − 24 = 400 wide and 108 − 24 = 84 high.
            Dim grosseText As Size = StringEx.MeasureText(text, msg.Font)
            Dim grosseLabel As Size = msg.Label_text.Size - New Size(msg.Label_text.Padding.Right + msg.Label_text.Padding.Left, msg.Label_text.Padding.Top + msg.Label_text.Padding.Bottom)

            'Mehr Höhe und Breite und evntl. Buttonanpassung

            Dim auffuellung As Integer = 20
            grosseText.Height = grosseText.Height + auffuellung
            grosseText.Width = grosseText.Width + auffuellung
            ' The form only ever grows, and only by the amount the padded text exceeds the label.
            ' Example: text measured at 450 × 40 becomes 470 × 60. The height stays, because 60 ≤
            ' 84, and the width grows by 470 − 400 = 70.
            If grosseText.Height > grosseLabel.Height Then msg.Size = New Size(msg.Width, msg.Height + (grosseText.Height - grosseLabel.Height))
            If grosseText.Width > grosseLabel.Width Then msg.Size = New Size(msg.Width + (grosseText.Width - grosseLabel.Width), msg.Height)

            ' The returned value is also stored on the form so it is returned after the checkbox
            ' is read.
            msg.DialogResult = msg.ShowDialog(owner)
            ' The checkbox state is written back on every exit, including closing with the title
            ' bar button. Closing that way makes ShowDialog return Cancel, even when only OK was
            ' offered.
            dontShowAgaing = msg.CheckBox1.Checked
            Return msg.DialogResult
        End Using
    End Function


#End Region


#Region "Spürt MessageBox Klicks"

    ''' <summary>
    ''' Which DialogResult this button means depends on the button set chosen in Show. Assigning
    ''' DialogResult closes the modal form.
    ''' </summary>
    Private Sub Button_abort_yes_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_abort_yes_ok.Click
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    Me.DialogResult = DialogResult.Abort
                Case MessageBoxButtons.OK
                    Me.DialogResult = DialogResult.OK
                Case MessageBoxButtons.OKCancel
                    Me.DialogResult = DialogResult.OK
                Case MessageBoxButtons.RetryCancel
                    ' This combination cannot be clicked normally, because the panel is hidden for
                    ' RetryCancel.
                    Throw New InvalidOperationException
                Case MessageBoxButtons.YesNo
                    Me.DialogResult = DialogResult.Yes
                Case MessageBoxButtons.YesNoCancel
                    Me.DialogResult = DialogResult.Yes
            End Select

        Catch ex As Exception
            ' None keeps the dialog open after the error box is shown.
            Me.DialogResult = Windows.Forms.DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub

    Private Sub Button_retry_no_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_retry_no.Click
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    Me.DialogResult = DialogResult.Retry
                Case MessageBoxButtons.OK
                    ' These cases belong to sets where this panel is hidden.
                    Throw New InvalidOperationException
                Case MessageBoxButtons.OKCancel
                    Throw New InvalidOperationException
                Case MessageBoxButtons.RetryCancel
                    Me.DialogResult = DialogResult.Retry
                Case MessageBoxButtons.YesNo
                    Me.DialogResult = DialogResult.No
                Case MessageBoxButtons.YesNoCancel
                    Me.DialogResult = DialogResult.No
            End Select

        Catch ex As Exception
            Me.DialogResult = Windows.Forms.DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub

    Private Sub Button_cancel_ignore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cancel_ignore.Click
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    Me.DialogResult = DialogResult.Ignore
                Case MessageBoxButtons.OK
                    ' These cases belong to sets where this panel is hidden.
                    Throw New InvalidOperationException
                Case MessageBoxButtons.OKCancel
                    Me.DialogResult = DialogResult.Cancel
                Case MessageBoxButtons.RetryCancel
                    Me.DialogResult = DialogResult.Cancel
                Case MessageBoxButtons.YesNo
                    Throw New InvalidOperationException
                Case MessageBoxButtons.YesNoCancel
                    Me.DialogResult = DialogResult.Cancel
            End Select

        Catch ex As Exception
            Me.DialogResult = Windows.Forms.DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Set by Show before ShowDialog. The click handlers use it to turn a click into a
    ''' DialogResult.
    ''' </summary>
    Private _buttons As MessageBoxButtons

#Region "Enter bzw. Escape soll bestimmten Button anspringen/auslösen"

    ''' <summary>
    ''' Set by Show and read in Shown to choose the button that gets focus.
    ''' </summary>
    Private _defaultButton As MessageBoxDefaultButton

#End Region

#End Region

#Region "Spiele die Viste oder Xp Soundeffekte ab, wenn gewünscht"

    ''' <summary>
    ''' Set by Show and read in Shown to choose the system sound.
    ''' </summary>
    Private _icon As MessageBoxIcon

#End Region

#End Region


#Region "Privaten Members"

    ''' <summary>
    ''' Focus is set in Shown because a control can only take focus once the form is visible. The
    ''' buttons run abort/yes/ok, retry/no, cancel/ignore from left to right. Button1 falls back to
    ''' the next visible button, so RetryCancel focuses Retry.
    ''' </summary>
    Private Sub CheckMessageBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Select Case _defaultButton
            Case MessageBoxDefaultButton.Button1
                If Button_abort_yes_ok.Visible Then
                    Button_abort_yes_ok.Focus()
                ElseIf Button_retry_no.Visible Then
                    Button_retry_no.Focus()
                ElseIf Button_cancel_ignore.Visible Then
                    Button_cancel_ignore.Focus()
                End If
            ' Button2 moves right to the third button when the middle one is hidden. With OK only,
            ' neither is visible and no button is focused here.
            Case MessageBoxDefaultButton.Button2
                If Button_retry_no.Visible Then
                    Button_retry_no.Focus()
                ElseIf Button_cancel_ignore.Visible Then
                    Button_cancel_ignore.Focus()
                End If
            Case MessageBoxDefaultButton.Button3
                Button_cancel_ignore.Focus()
        End Select


        ' The sound follows the icon passed to Show, so MessageBoxIcon.None stays silent.
        Select Case _icon
            Case MessageBoxIcon.Asterisk : My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            Case MessageBoxIcon.Hand : My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
            Case MessageBoxIcon.Exclamation : My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
            Case MessageBoxIcon.None
            Case MessageBoxIcon.Question : My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)

        End Select
    End Sub

#End Region

End Class
End Namespace
