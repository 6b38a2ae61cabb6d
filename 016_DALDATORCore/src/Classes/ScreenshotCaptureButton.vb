' A button that copies a picture of its top-level window, with the mouse cursor drawn in, to the
' clipboard when it is clicked or when Alt+PrintScreen is released. It tracks its parent and top
' form through WithEvents fields that BindWithParents rebinds whenever its own or its parent's
' parent changes, and it turns on KeyPreview so the form passes key events along. _vLocked lets
' one key release trigger at most one action: KeyDown from any source clears it and the first
' KeyUp sets it.
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Namespace Classes

<System.Drawing.ToolboxBitmap(GetType(Button))> _
<DebuggerNonUserCode()> _
Public Class ScreenshotCaptureButton : Inherits Button

    ''' <summary>
    ''' Reassigned in BindWithParents; because it is WithEvents, its handlers move to whichever
    ''' control is assigned.
    ''' </summary>
    Public WithEvents OwnerControl As Control

    Public WithEvents OwnerControl_TopForm As Form

    Private _vLocked As Boolean

#Region "Constructors"

    ''' <summary>
    ''' Without an owner the button gets its text, size and cursor but no position or parent.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.CreateInstance()
    End Sub

    Public Sub New(vOwner As Control)
        MyBase.New()
        Me.CreateInstance(vOwner)
    End Sub

#End Region

#Region "CreateInstance"

    Private Sub CreateInstance(Optional vOwner As Control = Nothing)

        'Set default text and states

        Me.SetDefaultText()
        Me.Size = New Size(150, 50)
        Me.Cursor = Cursors.Hand
        Me.BackColor = System.Drawing.SystemColors.Control

        ' Placement is left to the caller when no owner is given.
        If vOwner Is Nothing Then Return

        'Configuration

        Me.Location = New Point(vOwner.Width - Me.Width, 0)
        Me.Anchor = AnchorStyles.Right + AnchorStyles.Top
        Me.Parent = vOwner
        Me.BringToFront()

    End Sub

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' Handles the Click event of the ButtonScreenShot control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub ButtonScreenShot_Click(sender As Object, e As System.EventArgs) Handles Me.Click
        'handling of screen shot
        Me.CaptureScreenShot()
    End Sub

    ''' <summary>
    ''' Clearing the WithEvents fields unhooks the owner and form handlers.
    ''' </summary>
    Private Sub ScreenCaptureButton_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Me.OwnerControl = Nothing
        Me.OwnerControl_TopForm = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the button above controls added to the owner later.
    ''' </summary>
    Private Sub OwnerControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles OwnerControl.ControlAdded
        Me.BringToFront()
    End Sub

    Private Sub Control_ParentChanged(sender As Object, e As System.EventArgs) Handles Me.ParentChanged, OwnerControl.ParentChanged
        Me.BindWithParents()
    End Sub

    Private Sub ScreenCaptureButton_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    ''' <summary>
    ''' Key presses on the button, owner or form unlock the next KeyUp.
    ''' </summary>
    Private Sub ScreenCaptureButton_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, OwnerControl.KeyDown, OwnerControl_TopForm.KeyDown
        Me._vLocked = False
    End Sub

    ''' <summary>
    ''' The same key release can reach this handler from the button, the owner and the form; the
    ''' lock makes only the first one act until the next KeyDown.
    ''' </summary>
    Private Sub ScreenCaptureButton_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp, OwnerControl.KeyUp, OwnerControl_TopForm.KeyUp
        'initialize locking
        If Me._vLocked Then Return
        'lock
        Me._vLocked = True

        'handling of screen shot
        Select Case e.KeyData
            ' KeyData must match exactly, so Alt+Shift+PrintScreen falls to Case Else.
            Case Keys.Alt Or Keys.PrintScreen
                'capture screen shot
                Me.CaptureScreenShot()
            Case Else
                Console.WriteLine(e.KeyData.ToString)
        End Select
    End Sub

#End Region

#Region "Binding"

    ''' <summary>
    ''' The owner is always the current parent; the form is bound only once the button sits inside a
    ''' Form, otherwise the method stops after setting OwnerControl.
    ''' </summary>
    Private Sub BindWithParents()

        'initialize names
        Me.OwnerControl = Me.Parent

        'ownerconstrol top form
        If Me.TopLevelControl Is Nothing Then Return
        If Not TypeOf Me.TopLevelControl Is Form Then Return
        Me.OwnerControl_TopForm = CType(Me.TopLevelControl, Form)
        Me.OwnerControl_TopForm.KeyPreview = True

    End Sub

#End Region

#Region "Screen capture"

    ''' <summary>
    ''' The button hides itself and lets the window repaint so it is not in the picture; Finally
    ''' shows it again, even after an error or the early return.
    ''' </summary>
    Public Sub CaptureScreenShot()

        'The instance
        Me.Visible = False
        'Wait for page to redraw
        Application.DoEvents()

        Dim Owner As Control = Nothing
        Try
            'initialize
            If Not Me.TopLevelControl Is Nothing Then
                'get owner
                Owner = Me.TopLevelControl
                'screen capture
                Dim _screenshot As New ScreenShotCapture
                ' Captures the whole top-level window, including its borders, by handle.
                Using bmp As Bitmap = _screenshot.CaptureWindow(Owner.Handle)

                'handle failed
                If BitmapEx.IsEmptyOrNull(bmp) Then
                    Return
                End If

                'cursors
                Dim _cursor As Cursor = Cursor.Current
                Using bmpCursor As Bitmap = Basics.GetImageFromCursor(_cursor, Brushes.Transparent)

                'draw cursor
                Using grx As Graphics = Graphics.FromImage(bmp)

                'shift of cursor position
                Dim shiftX, shiftY As Integer
                ' Half of the total border width is taken as one side border, and the top offset
                ' is the remaining height difference. For an 816x639 window with an 800x600 client
                ' area, shiftX = 8 and shiftY = 639-600-8 = 31. The Integer /= rounds halves to
                ' even.
                shiftX = (Owner.Width - Owner.ClientRectangle.Width)
                shiftX /= 2
                shiftY = (Owner.Height - Owner.ClientRectangle.Height - shiftX)

                'get drawing position
                Dim _drawPosition As Point = (Owner.PointToClient(Control.MousePosition) - _cursor.HotSpot) + New Point(shiftX, shiftY)
                grx.DrawImage(bmpCursor, New Rectangle(_drawPosition.X, _drawPosition.Y, _cursor.Size.Width, _cursor.Size.Height))

                'set clipboard 
                Clipboard.SetImage(bmp)

                'dispose
                End Using
                End Using
                End Using
            End If
        Catch ex As Exception
            ' Errors go to the shared handler rather than to the caller.
            Basics.HandleException(Me, ex)
        Finally
            'dispose
            Owner = Nothing
            Me.Visible = True
        End Try

    End Sub

#End Region

#Region "SetText"

    Public Sub SetDefaultText()
        Me.Text = Me.DefaultText
    End Sub

    ''' <summary>
    ''' Two lines of text: the caption and the shortcut.
    ''' </summary>
    Public ReadOnly Property DefaultText As String
        Get
            Return _
                String.Format("{0}{1}{2}", "Capture screenshot", vbNewLine, "Alt + Print")
        End Get
    End Property

#End Region

End Class

End Namespace
