' A point shape built on DrawPoint that carries the same comment behaviour as CommentLine. It owns
' an edit text box and three buttons, and routes drawing, stream save and load, read-only changes
' and control events through the shared CommentObject helper, passing itself each time. The helper
' reads the controls, points and flags back through IPointStreamCommentObject. Deselecting,
' invalidating and disposing all call CommentObject.Accept, so those paths share one exit step.
Imports DALDATOR.Core.INTERFACEs
Imports System.Runtime.Serialization

Imports DALDATOR.CoreDrawing


<Serializable()> _
Public Class CommentPoint
    Inherits Classes.DrawPoint
    Implements IPointStreamCommentObject

    ''' <summary>
    ''' Each instance creates its own controls; WithEvents wires the Click and KeyUp handlers below,
    ''' and the helper gets them through the read-only properties.
    ''' </summary>
    Private WithEvents _TextBox As New MarkTextBox()
    Private WithEvents _AcceptButton As New System.Windows.Forms.Button()
    Private WithEvents _CancelButton As New System.Windows.Forms.Button()
    Private WithEvents _ColorButton As New System.Windows.Forms.Button()
    Private _Unique As Boolean
    ''' <summary>
    ''' Both points are only stored here, for the helper and any subclass to use.
    ''' </summary>
    Private _PointToCarSystem1 As PointF
    Private _PointToCarSystem2 As PointF

    Public Sub New()
        MyBase.New()
        ' The helper is handed the object after DrawPoint's constructor has finished.
        CommentObject.ctr(Me)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The helper calls come first, while the controls are still alive; the controls are then
        ' disposed and cleared, skipping any that are already Nothing, and the base is disposed
        ' last.
        CommentObject.Accept(Me)
        CommentObject.dispose(Me)
        If Not _AcceptButton Is Nothing Then _AcceptButton.Dispose()
        _AcceptButton = Nothing
        If Not _CancelButton Is Nothing Then _CancelButton.Dispose()
        _CancelButton = Nothing
        If Not _ColorButton Is Nothing Then _ColorButton.Dispose()
        _ColorButton = Nothing
        If Not _TextBox Is Nothing Then _TextBox.Dispose()
        _TextBox = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        ' The helper paints first, so its output lies under the point drawn by the base.
        CommentObject.OnDraw(Me, g)
        MyBase.Draw(g)
    End Sub

    Protected Overrides Sub DrawText(g As Graphics, text As String, textBounds As Rectangle, textFont As Font, textForeColor As Color, textBackColor As Color)
        ' Only the graphics and colors reach the helper; the base draws the text itself with the
        ' colors it was given.
        CommentObject.OnDrawText(Me, g, textForeColor, textBackColor)
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub

    Public Overrides Sub SaveToStream(vInfo As SerializationInfo, vOrderNr As Integer)
        ' The order is base first, then helper, both with the same order number; LoadFromStream
        ' follows the same order, and the two must stay matched.
        MyBase.SaveToStream(vInfo, vOrderNr)
        CommentObject.SaveToStream(Me, vInfo, vOrderNr)
    End Sub

    Public Overrides Sub LoadFromStream(vInfo As SerializationInfo, vOrderNr As Integer)
        MyBase.LoadFromStream(vInfo, vOrderNr)
        CommentObject.LoadFromStream(Me, vInfo, vOrderNr)
    End Sub

    Protected Overrides Sub SetStateTextBounds(textBoundsMustBeInsideDrawArea As Boolean)
        ' The argument is discarded and False is always passed, so the text is not forced inside
        ' the draw area.
        MyBase.SetStateTextBounds(False)
    End Sub

    Public Overrides Sub DrawHandles(g As Graphics)
        ' No handles are drawn while read-only.
        If [ReadOnly] Then Return
        MyBase.DrawHandles(g)
    End Sub

    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        ' After the base invalidation, CommentObject.Accept always runs.
        CommentObject.Accept(Me)
    End Sub

    ''' <summary>
    ''' Text des Kommentares
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            ' The helper's result replaces the value. If it equals the current text, the setter
            ' stops and raises no event; otherwise the event follows the base update.
            value = CommentObject.SetText(Me, value)
            If MyBase.Text = value Then Exit Property
            MyBase.Text = value
            OnTextChanged(System.EventArgs.Empty)
        End Set
    End Property

    Protected Overridable Sub OnTextChanged(e As System.EventArgs)
        RaiseEvent _TextChanged(Me, e)
    End Sub

    Public Event _TextChanged(sender As Object, e As System.EventArgs) Implements IPointStreamCommentObject._TextChanged

    'Set ReadOnly-Property
    Public Overrides Property Selected As Boolean
        Get
            ' While read-only this returns False whatever the base flag holds.
            If Not MyBase.Selected OrElse [ReadOnly] Then Return False
            Return True
        End Get
        Set(value As Boolean)
            ' Repeated values are ignored; clearing the selection calls CommentObject.Accept,
            ' while selecting does not.
            If MyBase.Selected = value Then Exit Property
            MyBase.Selected = value
            If Not value Then CommentObject.Accept(Me)
        End Set
    End Property
    Public Overrides Sub SetReadOnly(value As Boolean)
        ' The base changes first, then the helper gets the same value.
        MyBase.SetReadOnly(value)
        CommentObject.SetReadOnly(Me, value)
    End Sub

    Property PointToCarSystem1 As PointF Implements IPointStreamCommentObject.PointToCarSystem1
        Get
            Return _PointToCarSystem1
        End Get
        Set(value As PointF)
            _PointToCarSystem1 = value
        End Set
    End Property

    Property PointToCarSystem2 As PointF Implements IPointStreamCommentObject.PointToCarSystem2
        Get
            Return _PointToCarSystem2
        End Get
        Set(value As PointF)
            _PointToCarSystem2 = value
        End Set
    End Property

    ''' <summary>
    ''' A stored flag for the interface; nothing in this class reads it.
    ''' </summary>
    Public Property Unique As Boolean Implements IPointStreamCommentObject.Unique
        Get
            Return _Unique
        End Get
        Set(value As Boolean)
            _Unique = value
        End Set
    End Property

    ReadOnly Property TextBox As MarkTextBox Implements IPointStreamCommentObject.TextBox
        Get
            Return _TextBox
        End Get
    End Property
  
    ReadOnly Property AcceptButton As System.Windows.Forms.Button Implements IPointStreamCommentObject.AcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property

    ReadOnly Property CancelButton As System.Windows.Forms.Button Implements IPointStreamCommentObject.CancelButton
        Get
            Return _CancelButton
        End Get
    End Property

    ReadOnly Property ColorButton As System.Windows.Forms.Button Implements IPointStreamCommentObject.ColorButton
        Get
            Return _ColorButton
        End Get
    End Property

    Private Sub _AcceptButton_Click(sender As Object, e As System.EventArgs) Handles _AcceptButton.Click
    End Sub

    Private Sub _CancelButton_Click(sender As Object, e As System.EventArgs) Handles _CancelButton.Click
    End Sub

    Private Sub _ColorButton_Click(sender As Object, e As System.EventArgs) Handles _ColorButton.Click
        ' A click on the color button hands the color change to the helper.
        CommentObject.SetNewColor(Me)
    End Sub

    Private Sub _TextBox_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _TextBox.KeyUp
        ' Each KeyUp in the text box is forwarded to the helper unchanged.
        CommentObject.OnTextBoxKeyUp(Me, e)
    End Sub

    Public Sub ShowEdit(drawArea As Control) Implements INTERFACEs.IPointStreamCommentObject.ShowEdit
        ' Both editor methods just call the helper; ShowEdit also passes the control that hosts
        ' the editor.
        CommentObject.ShowEdit(Me, drawArea)
    End Sub

    Public Sub HideEdit() Implements INTERFACEs.IPointStreamCommentObject.HideEdit
        CommentObject.HideEdit(Me)
    End Sub

End Class
