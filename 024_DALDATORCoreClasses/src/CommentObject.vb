' Shared helpers implement the behaviour of comment objects such as CommentLabel, which forward
' their drawing, streaming, read-only and editing calls here with themselves as the first
' argument. Editing starts with ShowEdit, which places the object's text box and buttons on the
' drawing area and makes the buttons the form's accept and cancel buttons. It ends with Accept,
' which copies the text back, or Cancel, and both finish in HideEdit. The shared fields hold the
' state of one edit session and one pair of pens for all comment objects at once.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Design
Imports System.Drawing.Imaging
Imports System.Reflection.Emit
Imports System.Windows.Forms

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.Helper

Imports System.Math

Public Class CommentObject
    ''' <summary>
    ''' Holds the drawing area of the latest ShowEdit; HideEdit uses it to find the form, and
    ''' SetNewColor uses it to repaint.
    ''' </summary>
    Private Shared _DrawArea As IDrawAreaBase
    ''' <summary>
    ''' Hold the form's accept and cancel buttons as they were before ShowEdit replaced them;
    ''' HideEdit restores and then clears them.
    ''' </summary>
    Private Shared _savedAcceptBotton As Button
    Private Shared _savedCancelButton As Button
    ''' <summary>
    ''' These pens are reused across all draw calls and all comment objects. GetPen and GetLightPen
    ''' change their colour and width in place, so callers must not dispose what they receive.
    ''' </summary>
    Shared _pen As Pen
    Shared _lightPen As Pen

#Region " New/Dispose "
    Friend Shared Sub ctr(ByVal commentObj As IPointStreamCommentObject)
        commentObj.Color = Color.Black
        commentObj.DashColor = Color.White
        commentObj.TextBox.Visible = False
    End Sub
    Friend Shared Sub dispose(ByVal commentObj As IPointStreamCommentObject)
        ' This runs when any one comment object is disposed, even though the pens are shared; the
        ' getters simply create new ones on the next call.
        If _pen IsNot Nothing Then
            _pen.Dispose()
            _pen = Nothing
        End If
        If _lightPen IsNot Nothing Then
            _lightPen.Dispose()
            _lightPen = Nothing
        End If
    End Sub
#End Region

#Region " Draw "
    Public Shared Sub OnDrawText(ByVal commentObject As INTERFACEs.IPointStreamCommentObject, ByVal g As System.Drawing.Graphics, ByRef textForeColor As System.Drawing.Color, ByRef textBackColor As System.Drawing.Color)
        ' Beispiel wie man die Farbe des Textes darstellt
        textForeColor = textForeColor
        ' textBackColor is ByRef, so the caller draws the text over white at alpha 100.
        textBackColor = Color.FromArgb(100, Color.White)
    End Sub
    Public Shared Sub OnDraw(ByVal commentObject As INTERFACEs.IPointStreamCommentObject, ByVal g As System.Drawing.Graphics)
        ' The object must be a DrawRegion. Its Region is rebuilt on every draw before it is tested
        ' and filled below.
        DirectCast(commentObject, DrawRegion).CreateRegion()

        ' Fill alpha is 30 for read-only objects and 50 otherwise. FromArgb with a base colour
        ' replaces that colour's own alpha, so the 150 or 255 set by SetReadOnly does not reach
        ' the fill.
        Using brush As New SolidBrush(System.Drawing.Color.FromArgb(IIf(commentObject.ReadOnly, 30, 50), commentObject.Color))
            Dim drawRegion As DrawRegion = DirectCast(commentObject, DrawRegion)
            If Not drawRegion.Region Is Nothing Then
                Select Case commentObject.DrawType
                    Case DrawToolType.CommentLabel
                        If commentObject.Selected Then
                            Dim pen = GetPen(brush.Color)
                            ' DashStyle is set on the shared pen and stays on it for later GetPen
                            ' callers.
                            pen.DashStyle = DashStyle.DashDotDot
                            Dim rect = commentObject.TextBounds
                            ' Shrinks the text bounds by one pixel on the left and right only; for
                            ' example, a rectangle 100 wide at x 10 becomes 98 wide at x 11.
                            rect.Inflate(-1, 0)
                            g.DrawRectangle(pen, rect)
                            pen = Nothing
                        End If
                    Case DrawToolType.CommentRectangle, DrawToolType.CommentEllipse, DrawToolType.ReferencePoint
                        ' Read-only objects get only a light dashed outline of their bounds, and
                        ' only if they are a CommentRectangle or CommentEllipse. Editable ones get
                        ' their whole region filled.
                        If commentObject.ReadOnly Then
                            Dim pen = GetLightPen(brush.Color)
                            pen.DashStyle = DashStyle.DashDotDot
                            If TypeOf (commentObject) Is CommentRectangle Then
                                g.DrawRectangle(pen, commentObject.Bounds)
                            ElseIf TypeOf (commentObject) Is CommentEllipse Then
                                g.DrawEllipse(pen, commentObject.Bounds)
                            End If
                        Else
                            g.FillRegion(brush, drawRegion.Region)
                        End If
                End Select
            End If
            drawRegion = Nothing
        End Using
    End Sub
    Public Shared Function GetPen(ByVal color As Color) As Pen
        If _pen Is Nothing Then
            _pen = New Pen(color)
        Else
            _pen.Color = color
        End If
        Return _pen
    End Function
    ''' <summary>
    ''' Width defaults to 3 and is reapplied on every call, so a width from an earlier call never
    ''' carries over.
    ''' </summary>
    Public Shared Function GetLightPen(ByVal color As Color, Optional ByVal width As Integer = 3) As Pen
        If _lightPen Is Nothing Then
            ' The alpha is forced to 200 when the pen is created and on every later call.
            _lightPen = New Pen(Color.FromArgb(200, color), width)
        Else
            _lightPen.Color = Color.FromArgb(200, color)
            _lightPen.Width = width
        End If
        Return _lightPen
    End Function
#End Region

#Region " Behave "
    Public Shared Function SetText(ByVal commentObject As IPointStreamCommentObject, ByVal value As String) As String
        ' Any empty text becomes one space, so a comment's Text is never empty.
        If String.IsNullOrEmpty(value) Then
            value = Space(1)
        End If
        Return value
    End Function
    Public Shared Sub SetReadOnly(ByVal commentObject As IPointStreamCommentObject, ByVal value As Boolean)
        Const NotReadOnly As Boolean = False
        Const ReadOnly1 As Boolean = True
        Dim col As Color = commentObject.Color
        ' Only the alpha changes, to 255 when editable and 150 when read-only; for example, (255,
        ' 200, 0, 0) becomes (150, 200, 0, 0).
        If value = NotReadOnly Then
            commentObject.Color = Color.FromArgb(255, col.R, col.G, col.B)
        ElseIf value = ReadOnly1 Then
            commentObject.Color = Color.FromArgb(150, col.R, col.G, col.B)
        End If
    End Sub
#End Region

#Region "Interface Methods"
    Public Shared Sub Accept(ByVal commentObject As IPointStreamCommentObject)
        If commentObject Is Nothing Then Exit Sub
        If commentObject.TextBox Is Nothing Then Exit Sub
        ' Accept acts only while the editor is open, which is why Dispose, Invalidate, deselection
        ' and key handling can call it at any time.
        If commentObject.TextBox.Visible = False Then Exit Sub
        ' The text is copied before HideEdit so the typed value is committed. The Tag holds the
        ' drawing area that ShowEdit stored.
        commentObject.Text = commentObject.TextBox.Text
        commentObject.HideEdit()
        Dim drawArea As Control = DirectCast(commentObject.TextBox.Tag, Control)
        If drawArea Is Nothing Then Exit Sub
        drawArea.Refresh()
        ' The drawing area must also implement IDrawAreaFile. The file is marked dirty even when
        ' the text was not changed.
        DirectCast(drawArea, IDrawAreaFile).FileManager.FileManagerData.SetDirty(True)
    End Sub
    Public Shared Sub Cancel(ByVal commentObject As IPointStreamCommentObject)
        ' The text box content is not copied, so edits are dropped; the next ShowEdit reloads the
        ' box from Text.
        commentObject.HideEdit()
    End Sub
    Public Shared Sub SaveToStream(ByVal commentObject As IPointStreamCommentObject, ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        ' Keys carry the order number, so several objects can share one SerializationInfo; for
        ' example, vOrderNr 3 gives "PointToCarSystem1_3".
        vInfo.AddValue(String.Format("{0}{1}", "PointToCarSystem1_", vOrderNr), commentObject.PointToCarSystem1)
        vInfo.AddValue(String.Format("{0}{1}", "PointToCarSystem2_", vOrderNr), commentObject.PointToCarSystem2)
        vInfo.AddValue(String.Format("{0}{1}", "Unique_", vOrderNr), commentObject.Unique)
    End Sub
    Public Shared Sub LoadFromStream(ByVal commentObject As IPointStreamCommentObject, ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        commentObject.PointToCarSystem1 = DirectCast(vInfo.GetValue(String.Format("{0}{1}", "PointToCarSystem1_", vOrderNr), GetType(PointF)), PointF)
        commentObject.PointToCarSystem2 = DirectCast(vInfo.GetValue(String.Format("{0}{1}", "PointToCarSystem2_", vOrderNr), GetType(PointF)), PointF)
        ' Any failure reading the Unique entry, such as a missing key, is swallowed and leaves
        ' Unique as it was. The two points have no such guard.
        Try
            commentObject.Unique = CBool(vInfo.GetValue(String.Format("{0}{1}", "Unique_", vOrderNr), GetType(Boolean)))
        Catch ex As Exception : End Try
    End Sub
#End Region

#Region "Helper Methods"

    Public Shared Sub SetNewColor(ByVal commentObj As IPointStreamCommentObject)
        Using cd As New ColorDialog()
            ' On OK, the object's colour and the colour button follow the choice. The drawing area
            ' is repainted only when ShowEdit has stored one; when none is stored, Exit Sub also
            ' leaves before the Accept call.
            If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                commentObj.Color = cd.Color
                commentObj.ColorButton.BackColor = cd.Color
                If _DrawArea Is Nothing Then Exit Sub
                DirectCast(_DrawArea, Control).Refresh()
            End If
        End Using
        ' Accept runs whatever the dialog result, so picking a colour also ends the edit session.
        Accept(commentObj)
    End Sub

    Public Shared Sub HideEdit(ByVal commentObject As IPointStreamCommentObject)
        ' Setting Parent to Nothing removes the controls from the drawing area without disposing
        ' them, so a later ShowEdit can reuse them.
        If commentObject.TextBox.Visible = False Then Exit Sub
        commentObject.TextBox.Visible = False
        commentObject.TextBox.Parent = Nothing
        commentObject.AcceptButton.Visible = False
        commentObject.AcceptButton.Parent = Nothing
        commentObject.CancelButton.Visible = False
        commentObject.CancelButton.Parent = Nothing
        commentObject.ColorButton.Visible = False
        commentObject.ColorButton.Parent = Nothing
        Dim frm As Form = Nothing
        If _DrawArea IsNot Nothing Then
            frm = DirectCast(DirectCast(_DrawArea, Control).TopLevelControl, Form)
        End If
        If frm Is Nothing Then Exit Sub
        ' Restores the buttons ShowEdit saved, then clears them so the next session starts fresh.
        frm.AcceptButton = _savedAcceptBotton
        frm.CancelButton = _savedCancelButton
        frm.Focus()
        _savedAcceptBotton = Nothing
        _savedCancelButton = Nothing
    End Sub
    Public Shared Sub ShowEdit(ByVal commentObject As INTERFACEs.IPointStreamCommentObject, ByVal drawArea As System.Windows.Forms.Control)
        ' Visible serves as the "editor open" flag, so a second call while the editor is open
        ' changes nothing.
        If commentObject.TextBox.Visible Then Exit Sub
        _DrawArea = DirectCast(drawArea, IDrawAreaBase)

        With commentObject.TextBox
            .Location = commentObject.TextBounds.Location - New Point(0, 3)
            Dim textSize As Size = commentObject.TextBounds.Size
            ' Widths are handled in order: anything under 100 becomes 100; anything up to
            ' Bounds.Width + 5 becomes exactly that; anything wider stays. With Bounds.Width 200,
            ' a width of 80 gives 100, 150 gives 205, and 300 stays 300.
            Select Case textSize.Width
                Case Is < 100
                    textSize.Width = 100
                Case Is <= commentObject.Bounds.Width + 5
                    textSize.Width = commentObject.Bounds.Width + 5
            End Select
            commentObject.TextBox.Size = textSize
            commentObject.TextBox.Text = commentObject.Text
            commentObject.TextBox.Font = commentObject.Font
            commentObject.TextBox.Visible = True
            commentObject.TextBox.Parent = drawArea
            commentObject.TextBox.Focus()
            commentObject.TextBox.MarkText()
            ' Accept reads this Tag to repaint the area and mark its file dirty.
            commentObject.TextBox.Tag = drawArea

            commentObject.AcceptButton.Name = "AcceptButton"
            commentObject.AcceptButton.Text = ""
            commentObject.AcceptButton.Image = My.Resources.Accept_16
            ' The buttons sit off-screen at (-1000, -1000) but stay enabled and parented to the
            ' drawing area. Each is 32 wide and as tall as the text box.
            commentObject.AcceptButton.Location = New Point(-1000, -1000)
            commentObject.AcceptButton.Size = New Size(32, commentObject.TextBox.Height)
            commentObject.AcceptButton.Enabled = True
            commentObject.AcceptButton.Visible = True
            commentObject.AcceptButton.Parent = drawArea
            commentObject.CancelButton.Name = "CancelButton"
            commentObject.CancelButton.Text = ""
            commentObject.CancelButton.Image = My.Resources.Cancel_16
            commentObject.CancelButton.Location = New Point(-1000, -1000)
            commentObject.CancelButton.Size = commentObject.AcceptButton.Size
            commentObject.CancelButton.Enabled = True
            commentObject.CancelButton.Visible = True
            commentObject.CancelButton.Parent = drawArea
            commentObject.ColorButton.Name = "ColorButton"
            commentObject.ColorButton.Text = ""
            commentObject.ColorButton.BackColor = commentObject.Color
            commentObject.ColorButton.Location = New Point(-1000, -1000)
            commentObject.ColorButton.Size = commentObject.AcceptButton.Size
            commentObject.ColorButton.Enabled = True
            commentObject.ColorButton.Visible = True
            commentObject.ColorButton.Parent = drawArea

            Dim frm As Form = Nothing
            ' The form is looked up only when the drawing area is not itself a Form. Otherwise frm
            ' stays Nothing, the buttons are not registered, and nothing is saved for HideEdit to
            ' restore.
            If Not TypeOf drawArea Is Form AndAlso TypeOf drawArea Is Control Then
                frm = DirectCast(drawArea.TopLevelControl, Form)
            End If
            If frm Is Nothing Then Exit Sub
            ' TryCast gives Nothing when the form's current accept or cancel control is not a
            ' Button.
            _savedAcceptBotton = TryCast(frm.AcceptButton, Button)
            _savedCancelButton = TryCast(frm.CancelButton, Button)
            frm.AcceptButton = commentObject.AcceptButton
            frm.CancelButton = commentObject.CancelButton
        End With
    End Sub

#End Region

#Region "EventHandler"
    Public Shared Sub OnTextBoxKeyUp(ByVal commentObj As IPointStreamCommentObject, ByVal e As KeyEventArgs)
        If commentObj Is Nothing Then Exit Sub
        ' KeyData must match exactly, so Enter or Escape pressed with a modifier such as Shift
        ' does nothing here.
        If e.KeyData = Keys.Enter Then
            Accept(commentObj)
        ElseIf e.KeyData = Keys.Escape Then
            Cancel(commentObj)
        End If
    End Sub
#End Region

End Class
