' Three comment markers (rectangle, ellipse and polygon) each extend a drawing shape and implement
' IPointStreamCommentObject. Each override calls its base shape and also passes Me to a shared
' CommentObject routine, so the per-shape classes mainly hold state: the editor controls, two
' PointF values and the Unique flag. Order matters and is the same in every class.
' CommentObject.ctr runs at construction, and the helper draws before the base shape does. Saving
' and loading run the base first. Deselection, Invalidate and Dispose all go through
' CommentObject.Accept.
Imports DALDATOR.Core.INTERFACEs

''' <summary>
''' A comment marker drawn as a rectangle. It owns its inline editor: a MarkTextBox and accept,
''' cancel and colour buttons. CommentEllipse and CommentPolygon repeat this logic line for line, so
''' a change to one class normally has to be made in all three.
''' </summary>
<Serializable()> _
Public Class CommentRectangle
    Inherits DrawRectangle
    Implements IPointStreamCommentObject

    ''' <summary>
    ''' Raised only by OnTextChanged, which the Text setter calls only after the stored text has
    ''' actually changed. Listeners attach through the interface, so one handler works for all three
    ''' shapes.
    ''' </summary>
    Public Event _TextChanged(sender As Object, e As System.EventArgs) Implements IPointStreamCommentObject._TextChanged

    ''' <summary>
    ''' VB runs the field initializers of _TextBox and the three buttons after the implicit
    ''' MyBase.New and before this body, so CommentObject.ctr receives an object whose controls
    ''' already exist.
    ''' </summary>
    Public Sub New()
        CommentObject.ctr(Me)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Accept and the helper's dispose run while the text box and buttons are still set;
        ' clearing the fields first would hand those calls Nothing instead of the controls.
        CommentObject.Accept(Me)
        CommentObject.dispose(Me)
        ' Each control is disposed only if present and then set to Nothing, so a second Dispose
        ' call skips these blocks rather than disposing the same control twice.
        If _AcceptButton IsNot Nothing Then
            _AcceptButton.Dispose()
        End If
        _AcceptButton = Nothing
        If _CancelButton IsNot Nothing Then
            _CancelButton.Dispose()
        End If
        _CancelButton = Nothing
        If _ColorButton IsNot Nothing Then
            _ColorButton.Dispose()
        End If
        _ColorButton = Nothing
        If _TextBox IsNot Nothing Then
            _TextBox.Dispose()
        End If
        _TextBox = Nothing
        ' The base shape is disposed last, after everything this class owns has been released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The helper paints first on the same Graphics, so the base shape and its text are drawn on
    ''' top of whatever the helper puts there.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        CommentObject.OnDraw(Me, g)
        MyBase.Draw(g)
    End Sub

    ''' <summary>
    ''' The helper gets only the two colours; the base then draws the text with the original text,
    ''' bounds and font.
    ''' </summary>
    Protected Overrides Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal text As String, ByVal textBounds As System.Drawing.Rectangle, ByVal textFont As System.Drawing.Font, ByVal textForeColor As System.Drawing.Color, ByVal textBackColor As System.Drawing.Color)
        CommentObject.OnDrawText(Me, g, textForeColor, textBackColor)
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub

    ''' <summary>
    ''' The base fields are written first and the helper's follow under the same vOrderNr.
    ''' LoadFromStream reads in the same order, so a change to one order must be mirrored in the
    ''' other.
    ''' </summary>
    Public Overrides Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.SaveToStream(vInfo, vOrderNr)
        CommentObject.SaveToStream(Me, vInfo, vOrderNr)
    End Sub

    ''' <summary>
    ''' Mirrors SaveToStream: the base state is restored before the helper reads the
    ''' comment-specific values.
    ''' </summary>
    Public Overrides Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.LoadFromStream(vInfo, vOrderNr)
        CommentObject.LoadFromStream(Me, vInfo, vOrderNr)
    End Sub

    ''' <summary>
    ''' The caller's argument is ignored and False is always passed, so a comment's text is never
    ''' forced to stay inside the draw area.
    ''' </summary>
    Protected Overrides Sub SetStateTextBounds(ByVal textBoundsMustBeInsideDrawArea As Boolean)
        MyBase.SetStateTextBounds(False)
    End Sub

    ''' <summary>
    ''' A pure pass-through to the base frame drawing; only the rectangle class declares this
    ''' override.
    ''' </summary>
    Protected Overrides Sub DrawRectangleFrame(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle, ByVal rectThick As Integer, ByVal rectForeColor As System.Drawing.Color, ByVal rectBackColor As System.Drawing.Color)
        MyBase.DrawRectangleFrame(g, rect, rectThick, rectForeColor, rectBackColor)
    End Sub

    ''' <summary>
    ''' A read-only comment draws no handles, so it offers no visible grips for resizing or moving.
    ''' </summary>
    Public Overrides Sub DrawHandles(ByVal g As System.Drawing.Graphics)
        If Me.ReadOnly Then
            Return
        End If
        MyBase.DrawHandles(g)
    End Sub

    ''' <summary>
    ''' Any repaint request also runs Accept, after the base has been invalidated.
    ''' </summary>
    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        CommentObject.Accept(Me)
    End Sub

    Public Overrides Property Text() As String Implements IPointStreamCommentObject.Text
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' The helper sees the incoming value first and may return a different string. That
            ' result, not the caller's value, is compared and stored. For example, if the text is
            ' "A" and the helper returns "A", nothing is stored and no event fires.
            value = CommentObject.SetText(Me, value)

            ' VB string "=" treats Nothing and "" as equal, so setting Nothing on an empty comment
            ' changes nothing and raises no event.
            If MyBase.Text = value Then
                Return
            End If
            MyBase.Text = value
            OnTextChanged(System.EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Overridable so a subclass can react to a text change before or instead of raising
    ''' _TextChanged.
    ''' </summary>
    Protected Overridable Sub OnTextChanged(e As System.EventArgs)
        RaiseEvent _TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Reports True only when the base flag is set and the comment is not read-only, so a read-only
    ''' comment always looks unselected to callers.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            If MyBase.Selected = False OrElse Me.ReadOnly = True Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' The comparison uses MyBase.Selected, not this getter, so read-only masking does not
            ' block the store. A read-only comment whose base flag is True still gets set to False
            ' here, and Accept runs.
            If MyBase.Selected = value Then
                Return
            End If
            MyBase.Selected = value
            ' Only a change to unselected triggers Accept; selecting does not call the helper.
            If value = False Then
                CommentObject.Accept(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base read-only state is set before the helper is told, so the helper can read
    ''' Me.ReadOnly already updated.
    ''' </summary>
    Public Overrides Sub SetReadOnly(ByVal value As Boolean)
        MyBase.SetReadOnly(value)
        CommentObject.SetReadOnly(Me, value)
    End Sub


    Private Sub _AcceptButton_Click(sender As Object, e As System.EventArgs) Handles _AcceptButton.Click
    End Sub
    Private Sub _CancelButton_Click(sender As Object, e As System.EventArgs) Handles _CancelButton.Click
    End Sub
    ''' <summary>
    ''' Colour selection is handled entirely by the shared helper, with this object as the target.
    ''' </summary>
    Private Sub _ColorButton_Click(sender As Object, e As System.EventArgs) Handles _ColorButton.Click
        CommentObject.SetNewColor(Me)
    End Sub
    ''' <summary>
    ''' Every key released in the editor text box is forwarded with its KeyEventArgs to the helper.
    ''' </summary>
    Private Sub _TextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _TextBox.KeyUp
        CommentObject.OnTextBoxKeyUp(Me, e)
    End Sub

#Region "IPointStreamCommentObject"
    ''' <summary>
    ''' Created together with the object by field initializers. They are disposed and cleared only
    ''' in Dispose, and are exposed read-only below so the helper can reach them through the
    ''' interface.
    ''' </summary>
    Private WithEvents _TextBox As New MarkTextBox
    Private WithEvents _AcceptButton As New System.Windows.Forms.Button
    Private WithEvents _CancelButton As New System.Windows.Forms.Button
    Private WithEvents _ColorButton As New System.Windows.Forms.Button

    ''' <summary>
    ''' Auto-implemented with no logic of their own; the polygon class declares the same two
    ''' properties with explicit backing fields.
    ''' </summary>
    Public Property PointToCarSystem1() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem1
    Public Property PointToCarSystem2() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem2

    ''' <summary>
    ''' Auto-implemented flag with no logic in this class; only interface users read or set it.
    ''' </summary>
    Public Property Unique() As Boolean Implements INTERFACEs.IPointStreamCommentObject.Unique
    Public ReadOnly Property TextBox() As MarkTextBox Implements INTERFACEs.IPointStreamCommentObject.TextBox
        Get
            Return _TextBox
        End Get
    End Property
    Public ReadOnly Property AcceptButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.AcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property
    Public ReadOnly Property CancelButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.CancelButton
        Get
            Return _CancelButton
        End Get
    End Property
    Public ReadOnly Property ColorButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.ColorButton
        Get
            Return _ColorButton
        End Get
    End Property
    ''' <summary>
    ''' Takes the control the comment is drawn on and leaves all placement of the editor to the
    ''' shared helper.
    ''' </summary>
    Public Sub ShowEdit(drawArea As System.Windows.Forms.Control) Implements INTERFACEs.IPointStreamCommentObject.ShowEdit
        CommentObject.ShowEdit(Me, drawArea)
    End Sub
    ''' <summary>
    ''' The counterpart to ShowEdit, also fully delegated to the helper.
    ''' </summary>
    Public Sub HideEdit() Implements INTERFACEs.IPointStreamCommentObject.HideEdit
        CommentObject.HideEdit(Me)
    End Sub
#End Region

End Class


''' <summary>
''' The ellipse variant builds on DrawEllipse. Its members match CommentRectangle's, except that it
''' has no DrawRectangleFrame pass-through.
''' </summary>
<Serializable()> _
Public Class CommentEllipse
    Inherits DrawEllipse
    Implements IPointStreamCommentObject

    Public Event _TextChanged(sender As Object, e As System.EventArgs) Implements IPointStreamCommentObject._TextChanged

    Public Sub New()
        CommentObject.ctr(Me)
    End Sub

    ''' <summary>
    ''' Same teardown order as the rectangle: Accept and the helper's dispose, then the four
    ''' controls, then the base shape.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        CommentObject.Accept(Me)
        CommentObject.dispose(Me)
        If _AcceptButton IsNot Nothing Then
            _AcceptButton.Dispose()
        End If
        _AcceptButton = Nothing
        If _CancelButton IsNot Nothing Then
            _CancelButton.Dispose()
        End If
        _CancelButton = Nothing
        If _ColorButton IsNot Nothing Then
            _ColorButton.Dispose()
        End If
        _ColorButton = Nothing

        If _TextBox IsNot Nothing Then
            _TextBox.Dispose()
        End If
        _TextBox = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The helper draws first, so the ellipse outline and text end up on top.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        CommentObject.OnDraw(Me, g)
        MyBase.Draw(g)
    End Sub

    Protected Overrides Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal text As String, ByVal textBounds As System.Drawing.Rectangle, ByVal textFont As System.Drawing.Font, ByVal textForeColor As System.Drawing.Color, ByVal textBackColor As System.Drawing.Color)
        CommentObject.OnDrawText(Me, g, textForeColor, textBackColor)
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub

    ''' <summary>
    ''' Base first, then helper, under the same vOrderNr; LoadFromStream below must keep this order.
    ''' </summary>
    Public Overrides Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.SaveToStream(vInfo, vOrderNr)
        CommentObject.SaveToStream(Me, vInfo, vOrderNr)
    End Sub

    Public Overrides Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.LoadFromStream(vInfo, vOrderNr)
        CommentObject.LoadFromStream(Me, vInfo, vOrderNr)
    End Sub

    ''' <summary>
    ''' Always passes False, so the comment text may extend beyond the draw area.
    ''' </summary>
    Protected Overrides Sub SetStateTextBounds(ByVal textBoundsMustBeInsideDrawArea As Boolean)
        MyBase.SetStateTextBounds(False)
    End Sub

    Public Overrides Sub DrawHandles(ByVal g As System.Drawing.Graphics)
        If Me.ReadOnly Then
            Return
        End If
        MyBase.DrawHandles(g)
    End Sub

    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        CommentObject.Accept(Me)
    End Sub

    ''' <summary>
    ''' The helper may rewrite the value before the unchanged-text check. Only a real change is
    ''' stored and raises _TextChanged.
    ''' </summary>
    Public Overrides Property Text() As String Implements IPointStreamCommentObject.Text
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            value = CommentObject.SetText(Me, value)

            If MyBase.Text = value Then
                Return
            End If
            MyBase.Text = value
            OnTextChanged(System.EventArgs.Empty)
        End Set
    End Property

    Protected Overridable Sub OnTextChanged(e As System.EventArgs)
        RaiseEvent _TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' A read-only ellipse always reports unselected, while the setter below works on the base flag
    ''' directly.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            If MyBase.Selected = False OrElse Me.ReadOnly = True Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Compared with the base flag, so deselection still reaches Accept even while
            ' read-only.
            If MyBase.Selected = value Then
                Return
            End If
            MyBase.Selected = value
            If value = False Then
                CommentObject.Accept(Me)
            End If
        End Set
    End Property

    Public Overrides Sub SetReadOnly(ByVal value As Boolean)
        MyBase.SetReadOnly(value)
        CommentObject.SetReadOnly(Me, value)
    End Sub

    Private Sub _AcceptButton_Click(sender As Object, e As System.EventArgs) Handles _AcceptButton.Click
    End Sub
    Private Sub _CancelButton_Click(sender As Object, e As System.EventArgs) Handles _CancelButton.Click
    End Sub
    Private Sub _ColorButton_Click(sender As Object, e As System.EventArgs) Handles _ColorButton.Click
        CommentObject.SetNewColor(Me)
    End Sub
    Private Sub _TextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _TextBox.KeyUp
        CommentObject.OnTextBoxKeyUp(Me, e)
    End Sub

#Region "IPointStreamCommentObject"
    ''' <summary>
    ''' Owned controls, created at construction and released only in Dispose.
    ''' </summary>
    Private WithEvents _TextBox As New MarkTextBox
    Private WithEvents _AcceptButton As New System.Windows.Forms.Button
    Private WithEvents _CancelButton As New System.Windows.Forms.Button
    Private WithEvents _ColorButton As New System.Windows.Forms.Button

    Public Property PointToCarSystem1() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem1
    Public Property PointToCarSystem2() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem2

    Public Property Unique() As Boolean Implements INTERFACEs.IPointStreamCommentObject.Unique
    Public ReadOnly Property TextBox() As MarkTextBox Implements INTERFACEs.IPointStreamCommentObject.TextBox
        Get
            Return _TextBox
        End Get
    End Property
    Public ReadOnly Property AcceptButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.AcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property
    Public ReadOnly Property CancelButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.CancelButton
        Get
            Return _CancelButton
        End Get
    End Property
    Public ReadOnly Property ColorButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.ColorButton
        Get
            Return _ColorButton
        End Get
    End Property
    Public Sub ShowEdit(drawArea As System.Windows.Forms.Control) Implements INTERFACEs.IPointStreamCommentObject.ShowEdit
        CommentObject.ShowEdit(Me, drawArea)
    End Sub
    Public Sub HideEdit() Implements INTERFACEs.IPointStreamCommentObject.HideEdit
        CommentObject.HideEdit(Me)
    End Sub
#End Region

End Class

''' <summary>
''' The polygon variant builds on DrawPolygon. It keeps the same delegation as the other two but
''' declares its interface state with explicit fields after the interface methods.
''' </summary>
<Serializable()> _
Public Class CommentPolygon
    Inherits DrawPolygon
    Implements IPointStreamCommentObject

    Public Event _TextChanged(sender As Object, e As System.EventArgs) Implements IPointStreamCommentObject._TextChanged

    Public Sub New()
        CommentObject.ctr(Me)
    End Sub

    ''' <summary>
    ''' Same teardown order as the other two classes, with the base polygon disposed last.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        CommentObject.Accept(Me)
        CommentObject.dispose(Me)
        If _AcceptButton IsNot Nothing Then
            _AcceptButton.Dispose()
        End If
        _AcceptButton = Nothing
        If _CancelButton IsNot Nothing Then
            _CancelButton.Dispose()
        End If
        _CancelButton = Nothing
        If _ColorButton IsNot Nothing Then
            _ColorButton.Dispose()
        End If
        _ColorButton = Nothing

        If _TextBox IsNot Nothing Then
            _TextBox.Dispose()
        End If
        _TextBox = Nothing
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The helper draws before the polygon, so the polygon and its text are drawn over it.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        CommentObject.OnDraw(Me, g)
        MyBase.Draw(g)
    End Sub

    Protected Overrides Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal text As String, ByVal textBounds As System.Drawing.Rectangle, ByVal textFont As System.Drawing.Font, ByVal textForeColor As System.Drawing.Color, ByVal textBackColor As System.Drawing.Color)
        CommentObject.OnDrawText(Me, g, textForeColor, textBackColor)
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub

    ''' <summary>
    ''' The base polygon data is written before the helper's values, matching the read order in
    ''' LoadFromStream.
    ''' </summary>
    Public Overrides Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.SaveToStream(vInfo, vOrderNr)
        CommentObject.SaveToStream(Me, vInfo, vOrderNr)
    End Sub

    Public Overrides Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.LoadFromStream(vInfo, vOrderNr)
        CommentObject.LoadFromStream(Me, vInfo, vOrderNr)
    End Sub

    ''' <summary>
    ''' The argument is ignored; the text is never constrained to the draw area.
    ''' </summary>
    Protected Overrides Sub SetStateTextBounds(ByVal textBoundsMustBeInsideDrawArea As Boolean)
        MyBase.SetStateTextBounds(False)
    End Sub

    ''' <summary>
    ''' A read-only polygon shows no handles.
    ''' </summary>
    Public Overrides Sub DrawHandles(ByVal g As System.Drawing.Graphics)
        If Me.ReadOnly Then
            Return
        End If
        MyBase.DrawHandles(g)
    End Sub

    ''' <summary>
    ''' As in the other shapes, every invalidation is followed by Accept.
    ''' </summary>
    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        CommentObject.Accept(Me)
    End Sub

    Public Overrides Property Text() As String Implements IPointStreamCommentObject.Text
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' The value returned by the helper is the one compared and stored; an equal result
            ' leaves the text alone and raises no event.
            value = CommentObject.SetText(Me, value)

            If MyBase.Text = value Then
                Return
            End If
            MyBase.Text = value
            OnTextChanged(System.EventArgs.Empty)
        End Set
    End Property

    Protected Overridable Sub OnTextChanged(e As System.EventArgs)
        RaiseEvent _TextChanged(Me, e)
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            ' True only for a selected, editable polygon.
            If MyBase.Selected = False OrElse Me.ReadOnly = True Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Uses the base flag, so the read-only masking in the getter cannot make a deselection
            ' be skipped.
            If MyBase.Selected = value Then
                Return
            End If
            MyBase.Selected = value
            If value = False Then
                CommentObject.Accept(Me)
            End If
        End Set
    End Property

    Public Overrides Sub SetReadOnly(ByVal value As Boolean)
        MyBase.SetReadOnly(value)
        CommentObject.SetReadOnly(Me, value)
    End Sub

    Private Sub _AcceptButton_Click(sender As Object, e As System.EventArgs) Handles _AcceptButton.Click
    End Sub
    Private Sub _CancelButton_Click(sender As Object, e As System.EventArgs) Handles _CancelButton.Click
    End Sub
    Private Sub _ColorButton_Click(sender As Object, e As System.EventArgs) Handles _ColorButton.Click
        CommentObject.SetNewColor(Me)
    End Sub
    Private Sub _TextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _TextBox.KeyUp
        CommentObject.OnTextBoxKeyUp(Me, e)
    End Sub

#Region "IPointStreamCommentObject"

    ''' <summary>
    ''' Editor display is fully delegated; the drawArea control is passed through unchanged.
    ''' </summary>
    Public Sub ShowEdit(drawArea As System.Windows.Forms.Control) Implements INTERFACEs.IPointStreamCommentObject.ShowEdit
        CommentObject.ShowEdit(Me, drawArea)
    End Sub

    Public Sub HideEdit() Implements INTERFACEs.IPointStreamCommentObject.HideEdit
        CommentObject.HideEdit(Me)
    End Sub

    ''' <summary>
    ''' In a class body, Dim declares Private fields. These two back the PointToCarSystem properties
    ''' below, which only read and write them.
    ''' </summary>
    Dim _PointToCarSystem1 As System.Drawing.PointF
    Dim _PointToCarSystem2 As System.Drawing.PointF
    ''' <summary>
    ''' The same four editor controls as the other shapes, created by initializers before the
    ''' constructor body runs.
    ''' </summary>
    Dim WithEvents _TextBox As New MarkTextBox
    Dim WithEvents _AcceptButton As New System.Windows.Forms.Button
    Dim WithEvents _CancelButton As New System.Windows.Forms.Button
    Dim WithEvents _ColorButton As New System.Windows.Forms.Button
    Dim _SavedDrawAreaSize As System.Drawing.Size

    ''' <summary>
    ''' Auto-implemented, like Unique in the other two classes.
    ''' </summary>
    Public Property Unique() As Boolean Implements INTERFACEs.IPointStreamCommentObject.Unique

    ''' <summary>
    ''' A plain get and set over _PointToCarSystem1, with no check or conversion.
    ''' </summary>
    Public Property PointToCarSystem1() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem1
        Get
            Return _PointToCarSystem1
        End Get
        Set(ByVal value As System.Drawing.PointF)
            _PointToCarSystem1 = value
        End Set
    End Property

    Public Property PointToCarSystem2() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem2
        Get
            Return _PointToCarSystem2
        End Get
        Set(ByVal value As System.Drawing.PointF)
            _PointToCarSystem2 = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the owned text box to the helper through the interface; it is Nothing once Dispose
    ''' has run.
    ''' </summary>
    Public ReadOnly Property TextBox() As MarkTextBox Implements INTERFACEs.IPointStreamCommentObject.TextBox
        Get
            Return _TextBox
        End Get
    End Property

    Public ReadOnly Property AcceptButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.AcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property

    Public ReadOnly Property CancelButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.CancelButton
        Get
            Return _CancelButton
        End Get
    End Property

    Public ReadOnly Property ColorButton() As System.Windows.Forms.Button Implements INTERFACEs.IPointStreamCommentObject.ColorButton
        Get
            Return _ColorButton
        End Get
    End Property

#End Region

End Class
