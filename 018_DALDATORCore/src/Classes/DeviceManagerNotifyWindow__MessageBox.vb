' Shows a device manager's message request as a panel inside the parent form instead of a modal
' dialog, and blocks the requesting background thread until it is answered. The
' ShowMessageRequired handler stores the request in _e, which makes Shown true, so the base
' setState runs OnShowing on the UI thread to lay out the text and buttons. The handler then waits
' on the AutoResetEvent. A button click, the form closing or an operation-mode change sets the
' event. The handler then clears _e and calls setState again, which hides the panel through
' OnHiding. When the invokable control is hidden, a standard MessageBox is used instead.
Imports System.ComponentModel
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.Common.Basic
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Threading

Namespace Classes
''' <summary>
''' provides a user control to show (inject) a message box on the basis of a specified panel
''' </summary>
Partial Friend Class DeviceManagerNotifyWindow__MessageBox
    Inherits DeviceManagerNotifyWindow__base

    'instances should check if the current thread is a backround (thread)

    Friend WithEvents _deviceManager As IDeviceManager

    ''' <summary>
    ''' Found from TopLevelControl when the parent or visibility changes. Its FormClosing and
    ''' FormClosed events release a waiting caller without setting a DialogResult.
    ''' </summary>
    Private WithEvents _topLevelControl As Form
    ''' <summary>
    ''' The request being shown. It is non-null exactly while the panel counts as shown, and each
    ''' button click writes its answer into it.
    ''' </summary>
    Private _e As EventArgs.ShowMessageRequiredEventArgs
    ''' <summary>
    ''' Starts unsignaled and is also the SyncLock object, so only one caller waits inside the
    ''' handler at a time.
    ''' </summary>
    Private _autoResetEvent As New Threading.AutoResetEvent(False)

    ''' <summary>
    ''' Captions for the next showing only. Any left Nothing gets an English default, translated
    ''' when a language is set, and OnShowing resets all five to Nothing afterwards.
    ''' </summary>
    Friend Shared _msgOk As String
    Friend Shared _msgYes As String
    Friend Shared _msgNo As String
    Friend Shared _msgCancel As String
    Friend Shared _msgRetry As String
    ''' <summary>
    ''' An optional control shown in the label's place for a single showing. OnHiding detaches it
    ''' and clears it.
    ''' </summary>
    Friend Shared _ui As Control
    ''' <summary>Each button's distances to the panel's right and bottom edges, which its Bottom|Right anchor keeps.</summary>
    Private ReadOnly _anchorDistances As New Dictionary(Of Control, Size)

    ''' <summary>
    ''' The base constructor sets the parent and language and already calls setState. The call at
    ''' the end repeats it with the device manager assigned.
    ''' </summary>
    Public Sub New(ByVal parent As System.Windows.Forms.Control, ByVal deviceManager As IDeviceManager)
        MyBase.New(parent, deviceManager)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        'This is necessary, otherwise visual studio 2008 & 2010 won't show the components of _super control properly!
        'https://connect.microsoft.com/VisualStudio/feedback/details/558945/visual-studio-winforms-designer-does-not-render-usercontrol-properly-when-changing-usercontrol-size?wa=wsignin1.0
        _label.BackColor = Drawing.Color.Transparent
        _label_image.BackColor = Color.Transparent
        _button_ok.Location = _button_yes.Location 'because the designerview will only show the last button 
        _button_retry.Location = _button_yes.Location 'because the designerview will only show the last button 
        ' Distances are taken from the designer layout. For example, a client width of 400 and a
        ' button Right of 380 gives a stored width of 20.
        For Each b As Control In {_button_ok, _button_retry, _button_yes, _button_no, _button_cancel}
            _anchorDistances(b) = New Size(ClientSize.Width - b.Right, ClientSize.Height - b.Bottom)
        Next
        ' The rich text box takes the label's place and anchoring, so a message carrying an
        ' exception is shown read-only in the same spot.
        _richTextBox.Size = _label.Size
        _richTextBox.Location = _label.Location
        _richTextBox.Anchor = _label.Anchor
        _richTextBox.ReadOnly = True
        _deviceManager = deviceManager
        ' With no request yet, _e is Nothing, so this hides the panel.
        setState()
    End Sub

    Private Sub _deviceManager__OpModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deviceManager._OpModeChanged
        ' Releases a waiting caller without setting a DialogResult, so e keeps whatever result it
        ' already had.
        If _e IsNot Nothing Then _autoResetEvent.Set()
    End Sub
    Private Sub DeviceManagerNotifyWindow__MessageBox_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged, Me.VisibleChanged
        ' The form is kept even after the control moves, so the closing handlers stay attached to
        ' the last form found.
        If TypeOf TopLevelControl Is Form Then _topLevelControl = CType(TopLevelControl, Form)
        If _topLevelControl IsNot Nothing AndAlso _e IsNot Nothing Then
            ' Button1 focuses OK, Yes and Retry in turn, because different button sets put their
            ' first choice in a different button. Only the visible one among them can take focus.
            Select Case _e.DefaultButton
                Case Windows.Forms.MessageBoxDefaultButton.Button1
                    _button_ok.Focus()
                    _button_yes.Focus()
                    _button_retry.Focus()
                Case Windows.Forms.MessageBoxDefaultButton.Button2
                    _button_no.Focus()
                Case Windows.Forms.MessageBoxDefaultButton.Button3
                    _button_cancel.Focus()
            End Select
        End If
    End Sub
    Private Sub _deviceManager__ShowMessageRequired(ByVal sender As Object, ByVal e As EventArgs.ShowMessageRequiredEventArgs) Handles _deviceManager._ShowMessageRequired
        ' Without a device manager or invokable control, the request is dropped and e.DialogResult
        ' stays unset.
        If _deviceManager Is Nothing OrElse _deviceManager.InvokableControl Is Nothing Then
            Exit Sub
        ElseIf _deviceManager.InvokableControl.Visible = False Then
            ' Maps the style to a MessageBoxIcon. Any other style shows no icon.
            Dim icon As MessageBoxIcon = MessageBoxIcon.None
            Select Case e.Style
                Case MsgBoxStyle.Critical : icon = MessageBoxIcon.Error
                Case MsgBoxStyle.Exclamation : icon = MessageBoxIcon.Exclamation
                Case MsgBoxStyle.Information : icon = MessageBoxIcon.Information
                Case MsgBoxStyle.Question : icon = MessageBoxIcon.Question
            End Select
            ' This is a modal box whose caption is the application's product name.
            e.DialogResult = MessageBox.Show(e.Message, My.Application.Info.ProductName, e.Buttons, icon)
        Else
            ' The panel holds one request: a request made while another is shown waits for its
            ' answer (it overwrote _e, and the first caller was never released).
            SyncLock _autoResetEvent
                _e = e
                ' setState marshals itself to the UI thread, so the panel is shown before this
                ' thread blocks.
                setState()
                ' WaitOne blocks until a click or close event arrives. Those events run on the UI
                ' thread, so the caller must be a worker thread.
                If Not Thread.CurrentThread.IsBackground Then Throw New Exception("current caller thread must be background thread")
                _autoResetEvent.WaitOne()
                ' Clearing _e makes Shown false, so the next setState hides the panel.
                _e = Nothing
                setState()
                If _topLevelControl IsNot Nothing Then
                    ' Clearing these keeps Enter and Esc from reaching buttons that are now
                    ' hidden.
                    _topLevelControl.AcceptButton = Nothing
                    _topLevelControl.CancelButton = Nothing
                End If
            End SyncLock
        End If
    End Sub
    Private Sub _button_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _button_ok.Click, _button_retry.Click, _button_no.Click, _button_yes.Click, _button_cancel.Click, _topLevelControl.FormClosing, _topLevelControl.FormClosed
        ' Each button maps to its own DialogResult. A form closing leaves the result unchanged but
        ' still releases the caller.
        If sender Is _button_cancel Then
            _e.DialogResult = DialogResult.Cancel
        ElseIf sender Is _button_no Then
            _e.DialogResult = DialogResult.No
        ElseIf sender Is _button_ok Then
            _e.DialogResult = DialogResult.OK
        ElseIf sender Is _button_retry Then
            _e.DialogResult = DialogResult.Retry
        ElseIf sender Is _button_yes Then
            _e.DialogResult = DialogResult.Yes
        ElseIf sender IsNot _topLevelControl Then
            ' Any other sender is reported through ThrowNotImplementedException.
            Functions.DeviceManger.ThrowNotImplementedException(String.Format("{0}.{1}({2})", Me.GetType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, sender.Text))
        End If
        _autoResetEvent.Set()
    End Sub
    Public Overrides Sub OnShowing()
        ' Runs from the base setState on the UI thread before the panel is docked to fill.
        MyBase.OnShowing()
        If _label IsNot Nothing AndAlso _e IsNot Nothing Then
            ' Mono lays out only visible controls, and once the panel is shown or hidden it takes a
            ' hidden button's anchor from where the button stands: one hidden while the panel grew
            ' stayed under the text (OK and Retry after a Yes/No message). Each button is put where
            ' its anchor keeps it (on .NET it stands there already).
            For Each b In _anchorDistances.Keys
                ' For example, with a client width of 600, a stored distance of 20 and a button
                ' width of 75, X becomes 505.
                b.Location = New Point(ClientSize.Width - _anchorDistances(b).Width - b.Width, ClientSize.Height - _anchorDistances(b).Height - b.Height)
            Next
            ' Every button is hidden first so that only those of the requested set reappear. Any
            ' value not listed below, such as AbortRetryIgnore, leaves no button visible.
            _button_ok.Visible = False : _button_retry.Visible = False : _button_yes.Visible = False : _button_no.Visible = False : _button_cancel.Visible = False : _label.Visible = False
            ' Translation is used only when both the language device manager and its Language are
            ' set.
            Dim langSet As Boolean = DeviceManager__lng IsNot Nothing AndAlso DeviceManager__lng.Language IsNot Nothing
            If _msgOk Is Nothing Then
                _msgOk = "Ok"
                If langSet Then _msgOk = DeviceManager__lng.Language.Get(TranslateDeviceManager.Ok, _msgOk)
            End If
            If _msgYes Is Nothing Then
                _msgYes = "Yes"
                If langSet Then _msgYes = DeviceManager__lng.Language.Get(TranslateDeviceManager.Yes, _msgYes)
            End If
            If _msgNo Is Nothing Then
                _msgNo = "No"
                If langSet Then _msgNo = DeviceManager__lng.Language.Get(TranslateDeviceManager.No, _msgNo)
            End If
            If _msgCancel Is Nothing Then
                _msgCancel = "Cancel"
                If langSet Then _msgCancel = DeviceManager__lng.Language.Get(TranslateDeviceManager.Cancel, _msgCancel)
            End If
            If _msgRetry Is Nothing Then
                _msgRetry = "Retry"
                If langSet Then _msgRetry = DeviceManager__lng.Language.Get(TranslateDeviceManager.Retry, _msgRetry)
            End If
            Select Case _e.Buttons
                Case MessageBoxButtons.YesNo
                    _button_yes.Visible = True : _button_no.Visible = True
                    _button_yes.Text = _msgYes : _button_no.Text = _msgNo
                Case MessageBoxButtons.YesNoCancel
                    _button_yes.Visible = True : _button_no.Visible = True : _button_cancel.Visible = True
                    _button_yes.Text = _msgYes : _button_no.Text = _msgNo : _button_cancel.Text = _msgCancel
                Case MessageBoxButtons.OK
                    _button_ok.Visible = True
                    _button_ok.Text = _msgOk
                Case MessageBoxButtons.RetryCancel
                    _button_retry.Visible = True : _button_cancel.Visible = True
                    _button_retry.Text = _msgRetry : _button_cancel.Text = _msgCancel
                Case MessageBoxButtons.OKCancel
                    _button_ok.Visible = True : _button_cancel.Visible = True
                    _button_ok.Text = _msgOk : _button_cancel.Text = _msgCancel
            End Select
            ' Any other style shows no image.
            Select Case _e.Style
                Case MsgBoxStyle.Critical : _label_image.Image = Images.DeviceManger.Image_error_48
                Case MsgBoxStyle.Exclamation : _label_image.Image = Images.DeviceManger.Image_warning_48
                Case MsgBoxStyle.Information : _label_image.Image = Images.DeviceManger.Image_info_48
                Case MsgBoxStyle.Question : _label_image.Image = Images.DeviceManger.Image_question_48
                Case Else : _label_image.Image = Nothing
            End Select
            _label_image.Text = String.Empty
            Dock = DockStyle.Fill
            Dim c As Control = Nothing
            _label.Visible = False
            _richTextBox.Visible = False
            ' The content control is picked in order: a supplied _ui first, then the label for a
            ' plain message, then the rich text box when an exception is attached.
            If _ui IsNot Nothing Then
                c = _ui
                c.Size = _label.Size
                c.Location = _label.Location
                c.Anchor = _label.Anchor
                c.Parent = Me
            ElseIf _e.Exception Is Nothing Then
                c = _label
            Else
                c = _richTextBox
            End If
            c.Text = _e.Message
            c.BackColor = BackColor
            c.Visible = True
            c.BringToFront()
            ' Resetting the captions means the next request uses defaults again unless new ones
            ' are assigned.
            _msgOk = Nothing : _msgYes = Nothing : _msgNo = Nothing : _msgCancel = Nothing : _msgRetry = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Measures the text inside a 1000 by 1000 layout box and returns the region's right and bottom
    ''' edges plus one, truncated. For example, a Right of 120.4 gives 121.
    ''' </summary>
    Private Function MeasureText(ByVal graphics As Drawing.Graphics, ByVal text As String, ByVal font As Font) As Drawing.Size
        Dim stringFormat As New StringFormat
        Dim formattedRect As RectangleF = New RectangleF(0, 0, 1000, 1000)
        Dim ranges(0) As CharacterRange
        ranges(0) = New CharacterRange(0, text.Length)
        Dim regions(0) As Region
        stringFormat.SetMeasurableCharacterRanges(ranges)
        Dim regs() As Region = graphics.MeasureCharacterRanges(text, font, formattedRect, stringFormat)
        formattedRect = regs(0).GetBounds(graphics)
        Return New Drawing.Size(CInt(Math.Truncate(formattedRect.Right + 1)), CInt(Math.Truncate(formattedRect.Bottom + 1)))
    End Function
    Public Overrides Sub OnHiding()
        ' Runs from setState when Shown turns false, after the panel has been moved away and made
        ' invisible.
        MyBase.OnHiding()
        If _label IsNot Nothing Then
            _button_ok.Visible = False : _button_retry.Visible = False : _button_yes.Visible = False : _button_no.Visible = False : _button_cancel.Visible = False : _label.Visible = False
            _richTextBox.Visible = False
            ' Detaching _ui removes it from this panel, and clearing the field makes a later
            ' showing use it only if it is set again.
            If _ui IsNot Nothing Then _ui.Parent = Nothing
            _ui = Nothing
        End If
    End Sub
    Public Overrides ReadOnly Property Shown() As Boolean
        Get
            ' The base setState reads this to decide between showing and hiding.
            Return _e IsNot Nothing
        End Get
    End Property
End Class
End Namespace
