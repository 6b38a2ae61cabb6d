' Shows a modal dialog that works like the standard message box but also carries a "don't show
' again" checkbox, and hands the checkbox state back through a ByRef argument. The chain of Show
' overloads fills in defaults one parameter at a time until the full Show builds a form instance.
' That method localizes the texts through an ILanguage, picks the icon image, shows or hides three
' button panels, resizes the form to fit the text and runs it modally. The chosen buttons, icon
' and default button are stored in instance fields. The click handlers use them to map each
' physical button to a DialogResult, and the Shown handler uses them to set focus and play a
' sound.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace Classes
''' <summary>
''' A message Box provides a message and a checkbox to indicate if the user wants to see that message during the next show-times
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class CheckMessageBox
    Inherits Form

    ''' <summary>
    ''' stores the language
    ''' </summary>
    Public Shared _language As ILanguage

    ''' <summary>
    ''' stores the language as interface ILanguage
    ''' </summary>
    Public Shared Property Langauge() As INTERFACEs.ILanguage
        Get
            ' Backed by the public shared field, so a value set here is seen by every later Show
            ' call that falls back to the shared language. Writing the field directly changes it
            ' too.
            Return CheckMessageBox._language
        End Get
        Set(ByVal Value As INTERFACEs.ILanguage)
            CheckMessageBox._language = Value
        End Set
    End Property

#Region "Overload"
    ''' <summary>
    ''' Overloads without an owner pass Nothing as the owner and forward to the owner overload with
    ''' the same arguments, so they pick up the same defaults.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing)
    End Function
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
            ) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption)
    End Function
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
            , ByVal buttons As MessageBoxButtons) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons)
    End Function
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
            , ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon)
    End Function
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
             , ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=defaultButton)
    End Function
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
             , ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=defaultButton, font:=font)
    End Function
    ''' <summary>
    ''' Apart from the full Show, this is the only overload that takes a language, so it bypasses
    ''' the shared Langauge property. Passing Nothing here leaves every text in English.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByRef dontShowAgaing As Boolean, ByVal caption As String _
             , ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font, ByVal lng As ILanguage) As DialogResult
        Return CheckMessageBox.Show(owner:=Nothing, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=defaultButton, font:=font, lng:=lng)
    End Function
    ''' <summary>
    ''' Each owner overload supplies one default and forwards to the next longer one: an empty
    ''' caption, then OK buttons, no icon, Button1 as default, no font and finally the shared
    ''' language. For example Show(owner, text, flag) ends in the full Show with caption empty,
    ''' buttons OK, icon None, defaultButton Button1, font Nothing and lng Langauge.
    ''' </summary>
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean) As DialogResult
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=String.Empty)
    End Function
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean _
             , ByVal caption As String) As DialogResult
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption, buttons:=MessageBoxButtons.OK)
    End Function
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean _
             , ByVal caption As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=MessageBoxIcon.None)
    End Function
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean _
             , ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=MessageBoxDefaultButton.Button1)
    End Function
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean _
     , ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=defaultButton _
                                    , font:=Nothing)
    End Function
    Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByRef dontShowAgaing As Boolean _
          , ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon _
          , ByVal defaultButton As MessageBoxDefaultButton, ByVal font As Font) As DialogResult
        ' Langauge is read at call time, so changing it affects every call made afterwards.
        Return CheckMessageBox.Show(owner:=owner, text:=text, dontShowAgaing:=dontShowAgaing, caption:=caption _
                                    , buttons:=buttons, icon:=icon, defaultButton:=defaultButton _
                                    , font:=font, lng:=Langauge)
    End Function

#End Region

    ''' <summary>
    ''' displays a MessageBox containing the passed informations
    ''' </summary>
    ''' <param name="owner">sets or shows the owner window</param>
    ''' <param name="text">sets or shows the text</param>
    ''' <param name="dontShowAgaing">sets or shows the don't show again checkbox</param>
    ''' <param name="caption">sets or shows the caption</param>
    ''' <param name="buttons">sets or shows the buttons to display</param>
    ''' <param name="icon">sets or shows the icon to display</param>
    ''' <param name="defaultButton">sets or shows the default button to display</param>
    ''' <param name="font">sets or shows the font to use</param>
    ''' <returns>Returns the dialog box result when it is closed.</returns>
    ''' <remarks></remarks>
    Public Shared Function Show( _
           ByVal owner As IWin32Window _
         , ByVal text As String _
         , ByRef dontShowAgaing As Boolean _
         , ByVal caption As String _
         , ByVal buttons As MessageBoxButtons _
         , ByVal icon As MessageBoxIcon _
         , ByVal defaultButton As MessageBoxDefaultButton _
         , ByVal font As Font _
         , ByVal lng As ILanguage _
         ) As DialogResult
        ' A new form is created for each call and disposed when the Using block ends, after its
        ' result and checkbox state have been read.
        Using cmb As New CheckMessageBox

            ' English texts used when no language is given. Each one is also handed to lng.Get
            ' together with its key.
            Dim messify As String = "Don't show this message again"
            Dim okay As String = "Ok"
            Dim yes As String = "Yes"
            Dim no As String = "No"
            Dim cancel As String = "Cancel"
            Dim abort As String = "Abort"
            Dim retry As String = "Retry"
            Dim ignore As String = "Ignore"
            ' Without a language, every label keeps the English string above.
            If lng IsNot Nothing Then
                messify = lng.Get(TransCheckMessageBox.DontShowAgain, messify)

                okay = lng.Get(TransCheckMessageBox.Ok, okay)
                yes = lng.Get(TransCheckMessageBox.Yes, yes)
                no = lng.Get(TransCheckMessageBox.No, no)
                cancel = lng.Get(TransCheckMessageBox.Cancel, cancel)
                abort = lng.Get(TransCheckMessageBox.Abort, abort)
                retry = lng.Get(TransCheckMessageBox.Retry, retry)
                ignore = lng.Get(TransCheckMessageBox.Ignore, ignore)
            End If

            ' Preloads the checkbox with the caller's current value, so a value passed in as True
            ' shows as ticked.
            cmb.CheckBox1.Checked = dontShowAgaing
            cmb.CheckBox1.Visible = True  'to avoid that the checkbox stays invisible (there was a bug: checkbox was invisible if a other message box with a checkbox was displayed before
            cmb.CheckBox1.Text = messify

            ' The caption goes to the title bar. The shorter overloads pass an empty caption,
            ' which leaves the title blank.
            cmb.Text = caption
            cmb.Label_text.Text = text

            'set the icon
            cmb._icon = icon
            ' MessageBoxIcon has aliases with equal values: Information equals Asterisk, Hand and
            ' Stop equal Error, and Warning equals Exclamation. Select Case takes the first
            ' matching branch, so Information gets the Asterisk image, Hand and Stop get the Error
            ' image, and Warning gets the Exclamation image.
            Select Case icon
                Case MessageBoxIcon.Asterisk
                    cmb.Label_icon.Image = My.Resources.msgAsterisk32
                Case MessageBoxIcon.Error
                    cmb.Label_icon.Image = My.Resources.msgError32
                Case MessageBoxIcon.Exclamation
                    cmb.Label_icon.Image = My.Resources.msgExclamation32
                Case MessageBoxIcon.Hand
                    cmb.Label_icon.Image = My.Resources.msgHand32
                Case MessageBoxIcon.Information
                    cmb.Label_icon.Image = My.Resources.msgInformation32
                Case MessageBoxIcon.None
                    cmb.Label_icon.Image = Nothing
                Case MessageBoxIcon.Question
                    cmb.Label_icon.Image = My.Resources.msgQuestion32
                Case MessageBoxIcon.Stop
                    cmb.Label_icon.Image = My.Resources.msgStop32
                Case MessageBoxIcon.Warning
                    cmb.Label_icon.Image = My.Resources.msgWarning32
            End Select
            ' Hides the icon label whenever no image was assigned, as with MessageBoxIcon.None.
            cmb.Label_icon.Visible = cmb.Label_icon.Image IsNot Nothing

            ' compute MessageBsbuttons that are currently visible 
            cmb._buttons = buttons
            ' Width of the first button panel, used for every hidden panel and subtracted from the
            ' form once per panel hidden. For example, OK hides two panels, so with a panel 100
            ' pixels wide the form becomes 200 pixels narrower and keeps its height.
            Dim buttonsVisible = New Size(cmb.Panel_abort_yes_ok.Width, 0)

            'set the buttons
            Select Case buttons
                ' All three panels stay visible and the form keeps its width.
                Case MessageBoxButtons.AbortRetryIgnore
                    cmb.Panel_abort_yes_ok.Visible = True
                    cmb.Panel_retry_no.Visible = True
                    cmb.Panel_cancel_ignore.Visible = True

                    ' The leading ampersand makes the first letter of the label an Alt-key
                    ' mnemonic for that button.
                    cmb.Button_abort_yes_ok.Text = "&" & abort
                    cmb.Button_retry_no.Text = "&" & retry
                    cmb.Button_cancel_ignore.Text = "&" & ignore

                ' OK uses only the first panel. The form narrows by two panel widths, and the
                ' unused buttons get empty text.
                Case MessageBoxButtons.OK
                    cmb.Panel_abort_yes_ok.Visible = True
                    cmb.Panel_retry_no.Visible = False
                    cmb.Size -= buttonsVisible
                    cmb.Panel_cancel_ignore.Visible = False
                    cmb.Size -= buttonsVisible

                    cmb.Button_abort_yes_ok.Text = "&" & okay
                    cmb.Button_retry_no.Text = ""
                    cmb.Button_cancel_ignore.Text = ""

                ' OKCancel hides the middle panel, so the form narrows by one panel width and
                ' Cancel sits on the third button.
                Case MessageBoxButtons.OKCancel
                    cmb.Panel_abort_yes_ok.Visible = True
                    cmb.Panel_retry_no.Visible = False
                    cmb.Size -= buttonsVisible
                    cmb.Panel_cancel_ignore.Visible = True

                    cmb.Button_abort_yes_ok.Text = "&" & okay
                    cmb.Button_retry_no.Text = ""
                    cmb.Button_cancel_ignore.Text = "&" & cancel

                ' RetryCancel hides the first panel, so Retry sits on the middle button and Cancel
                ' on the third.
                Case MessageBoxButtons.RetryCancel
                    cmb.Panel_abort_yes_ok.Visible = False
                    cmb.Size -= buttonsVisible
                    cmb.Panel_retry_no.Visible = True
                    cmb.Panel_cancel_ignore.Visible = True

                    cmb.Button_abort_yes_ok.Text = ""
                    cmb.Button_retry_no.Text = "&" & retry
                    cmb.Button_cancel_ignore.Text = "&" & cancel

                ' YesNo hides the last panel and narrows the form by one panel width.
                Case MessageBoxButtons.YesNo
                    cmb.Panel_abort_yes_ok.Visible = True
                    cmb.Panel_retry_no.Visible = True
                    cmb.Panel_cancel_ignore.Visible = False
                    cmb.Size -= buttonsVisible

                    cmb.Button_abort_yes_ok.Text = "&" & yes
                    cmb.Button_retry_no.Text = "&" & no
                    cmb.Button_cancel_ignore.Text = ""

                Case MessageBoxButtons.YesNoCancel
                    cmb.Panel_abort_yes_ok.Visible = True
                    cmb.Panel_retry_no.Visible = True
                    cmb.Panel_cancel_ignore.Visible = True

                    cmb.Button_abort_yes_ok.Text = "&" & yes
                    cmb.Button_retry_no.Text = "&" & no
                    cmb.Button_cancel_ignore.Text = "&" & cancel

                Case Else
                    ' Any value outside the six button sets is rejected before the form is shown,
                    ' and the Using block still disposes the form.
                    Throw New System.ComponentModel.InvalidEnumArgumentException()
            End Select
            ' Stored for the Shown handler, which moves focus only once the form is on screen.
            cmb._defaultButton = defaultButton
            ' The font must be set before the measurement below, which measures with cmb.Font.
            ' Passing Nothing keeps the form's own font.
            If font IsNot Nothing Then
                cmb.Font = font
            End If


            'compute best button size
            Dim siz = cmb.Label_text.Size - New Size(cmb.Label_text.Padding.Right + cmb.Label_text.Padding.Left, cmb.Label_text.Padding.Top + cmb.Label_text.Padding.Bottom) ' allowed size

            ' for security add some pixels
            Const extraPixels As Integer = 20

            ' Worked example: a label of 300 by 100 with 5 pixels of padding on each side allows
            ' 290 by 90. A text measuring 350 by 60 becomes 370 by 80 after the extra pixels. The
            ' height fits, but the width is 80 over, so the form becomes 80 pixels wider. These
            ' checks only ever enlarge the form.
            Dim messageBoxsize As Size = StringEx.MeasureText(text, cmb.Font)
            messageBoxsize.Height += extraPixels
            messageBoxsize.Width += extraPixels

            ' Height and width are checked separately, so a long single line can widen the form
            ' without making it taller.
            If messageBoxsize.Height > siz.Height Then
                cmb.Size = New Size(cmb.Width, cmb.Height + ((messageBoxsize.Height) - siz.Height))
            End If
            If messageBoxsize.Width > siz.Width Then
                cmb.Size = New Size((cmb.Width + (messageBoxsize.Width)) - siz.Width, cmb.Height)
            End If
            ' ShowDialog blocks until a click handler sets a DialogResult other than None or the
            ' form is closed. Closing it from the title bar gives Cancel.
            cmb.DialogResult = cmb.ShowDialog(owner)
            ' The ByRef argument receives the final checkbox state whichever button was pressed,
            ' so the caller can store the choice even after Cancel.
            dontShowAgaing = cmb.CheckBox1.Checked
            Return cmb.DialogResult
        End Using
    End Function


    ''' <summary>
    ''' Set by the full Show before ShowDialog and read by the event handlers. A form created
    ''' without Show keeps the enum defaults OK, Button1 and None.
    ''' </summary>
    Private _buttons As MessageBoxButtons
    Private _defaultButton As MessageBoxDefaultButton
    Private _icon As MessageBoxIcon
    ''' <summary>
    ''' Handles the Click event of the Button_abort_yes_ok control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub Button_abort_yes_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_abort_yes_ok.Click
        ' Maps the first button to the result for the current button set. Assigning DialogResult
        ' on a modal form closes it with that result.
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    DialogResult = DialogResult.Abort
                Case MessageBoxButtons.OK
                    DialogResult = DialogResult.OK
                Case MessageBoxButtons.OKCancel
                    DialogResult = DialogResult.OK
                Case MessageBoxButtons.RetryCancel
                    ' RetryCancel hides this button's panel, so this branch is an error path. The
                    ' exception is caught below, the dialog stays open and the message is shown.
                    Throw New InvalidOperationException()
                Case MessageBoxButtons.YesNo
                    DialogResult = DialogResult.Yes
                Case MessageBoxButtons.YesNoCancel
                    DialogResult = DialogResult.Yes
            End Select

        Catch ex As Exception
            ' None keeps the modal form open after the error message is dismissed.
            DialogResult = DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub


    ''' <summary>
    ''' Handles the Click event of the Button_retry_no control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub Button_retry_no_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_retry_no.Click
        ' The second button yields Retry or No. OK and OKCancel hide its panel, so for those sets
        ' the branch ends in the catch below.
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    DialogResult = DialogResult.Retry
                Case MessageBoxButtons.OK
                    Throw New InvalidOperationException()
                Case MessageBoxButtons.OKCancel
                    Throw New InvalidOperationException()
                Case MessageBoxButtons.RetryCancel
                    DialogResult = DialogResult.Retry
                Case MessageBoxButtons.YesNo
                    DialogResult = DialogResult.No
                Case MessageBoxButtons.YesNoCancel
                    DialogResult = DialogResult.No
            End Select

        Catch ex As Exception
            ' Resetting to None keeps the dialog open, as in the first button's handler.
            DialogResult = DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the Button_cancel_ignore control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub Button_cancel_ignore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_cancel_ignore.Click
        ' The third button yields Ignore or Cancel. OK and YesNo hide its panel, so for those sets
        ' it ends in the catch below.
        Try
            Select Case _buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    DialogResult = DialogResult.Ignore
                Case MessageBoxButtons.OK
                    Throw New InvalidOperationException()
                Case MessageBoxButtons.OKCancel
                    DialogResult = DialogResult.Cancel
                Case MessageBoxButtons.RetryCancel
                    DialogResult = DialogResult.Cancel
                Case MessageBoxButtons.YesNo
                    Throw New InvalidOperationException()
                Case MessageBoxButtons.YesNoCancel
                    DialogResult = DialogResult.Cancel
            End Select
        Catch ex As Exception
            ' Resetting to None keeps the dialog open after the error message.
            DialogResult = DialogResult.None
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Shown event of the CheckMessageBox control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub CheckMessageBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'set the focus to the requested button
        Select Case _defaultButton
            ' Button1 falls back along the row to the first visible button. For example,
            ' RetryCancel focuses Retry because the first button's panel is hidden.
            Case MessageBoxDefaultButton.Button1
                If (Button_abort_yes_ok.Visible) Then
                    Button_abort_yes_ok.Focus()
                ElseIf (Button_retry_no.Visible) Then
                    Button_retry_no.Focus()
                ElseIf (Button_cancel_ignore.Visible) Then
                    Button_cancel_ignore.Focus()
                End If

            ' Button2 tries the middle button and then the third. With OK, neither is visible and
            ' focus stays where the form put it.
            Case MessageBoxDefaultButton.Button2
                If (Button_retry_no.Visible) Then
                    Button_retry_no.Focus()
                ElseIf (Button_cancel_ignore.Visible) Then
                    Button_cancel_ignore.Focus()
                End If

            ' Button3 focuses the third button without checking whether it is visible.
            Case MessageBoxDefaultButton.Button3
                Button_cancel_ignore.Focus()

            Case Else
                ' do nothing
        End Select
        ' Plays the system sound for the stored icon after focus is set. Because of the same enum
        ' aliases as in Show, Information plays Asterisk, Hand and Stop play Hand through the
        ' Error branch, and Warning plays Exclamation.
        Select Case _icon
            Case MessageBoxIcon.Asterisk
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            Case MessageBoxIcon.Error
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
            Case MessageBoxIcon.Exclamation
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
            Case MessageBoxIcon.Hand
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
            Case MessageBoxIcon.Information
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            Case MessageBoxIcon.None
                ' nothing to play
            Case MessageBoxIcon.Question
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Question)
            Case MessageBoxIcon.Stop
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
            Case MessageBoxIcon.Warning
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        End Select

    End Sub

End Class
End Namespace
