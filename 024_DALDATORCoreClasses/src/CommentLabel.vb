' A text label on the drawing that also works as an editable comment. It keeps its drawing,
' streaming and selection from DrawLabel and hands the comment-specific parts to the shared
' helpers in CommentObject, passing itself in each call. Each instance owns an in-place editor: a
' MarkTextBox and accept, cancel and colour buttons. CommentObject.ShowEdit puts these on the
' drawing area, and Accept, Cancel or HideEdit take them down again. Pending edits are committed
' through Accept whenever the label is invalidated, deselected or disposed.
Imports System.Runtime.Serialization
Imports DALDATOR.Core
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports System.Drawing.Drawing2D

<Serializable()>
Public Class CommentLabel
    Inherits DrawLabel
    Implements IPointStreamCommentObject

#Region " New/Dispose "
    Public Sub New()
        ' Sets a black colour and a white dash colour and hides the editor text box, so Accept and
        ' HideEdit do nothing until ShowEdit has run.
        CommentObject.ctr(Me)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Accept runs before the controls are disposed, so text still typed in an open editor is
        ' written into Text rather than lost. CommentObject.dispose then releases the pens shared
        ' by all comment objects, and GetPen and GetLightPen recreate them on next use.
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
#End Region

#Region " Draw "
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        ' The selection outline or region fill is drawn before the base label, so the label is
        ' painted over it.
        CommentObject.OnDraw(Me, g)
        MyBase.Draw(g)
    End Sub
    Protected Overrides Sub DrawText(ByVal g As System.Drawing.Graphics, ByVal text As String, ByVal textBounds As System.Drawing.Rectangle, ByVal textFont As System.Drawing.Font, ByVal textForeColor As System.Drawing.Color, ByVal textBackColor As System.Drawing.Color)
        ' textBackColor is passed ByRef, so the semi-transparent white chosen by OnDrawText is the
        ' background handed on to the base DrawText. The foreground comes back unchanged.
        CommentObject.OnDrawText(Me, g, textForeColor, textBackColor)
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub
    ''' <summary>
    ''' The empty override means a comment label draws no cross.
    ''' </summary>
    Public Overrides Sub DrawCross(ByVal g As System.Drawing.Graphics, ByVal crossForeColor As System.Drawing.Color, ByVal crossBackColor As System.Drawing.Color, ByVal crossWidth As Integer)
    End Sub
#End Region

#Region "LoadSave from/to Stream"
    Public Overrides Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        ' Base data is written first. The comment's two points and Unique flag follow under keys
        ' suffixed with the same vOrderNr, which LoadFromStream reads back with that number.
        MyBase.SaveToStream(vInfo, vOrderNr)
        CommentObject.SaveToStream(Me, vInfo, vOrderNr)
    End Sub
    Public Overrides Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vOrderNr As Integer)
        MyBase.LoadFromStream(vInfo, vOrderNr)
        CommentObject.LoadFromStream(Me, vInfo, vOrderNr)
    End Sub
#End Region

#Region " Behave "
    Protected Overrides Sub SetStateTextBounds(ByVal textBoundsMustBeInsideDrawArea As Boolean)
        ' The argument is ignored and False is always passed, so the base never requires the text
        ' bounds to fit inside the draw area.
        MyBase.SetStateTextBounds(False)
    End Sub
    ''' <summary>
    ''' Left empty, so no resize handles are drawn for a comment label.
    ''' </summary>
    Public Overrides Sub DrawHandles(ByVal g As System.Drawing.Graphics)
    End Sub
    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        ' Invalidating also commits any open editor text.
        CommentObject.Accept(Me)
    End Sub
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' SetText turns Nothing or "" into a single space, so Text is never empty.
            ' _TextChanged is raised only when the result differs from the current value; for
            ' example, setting "" on a label already holding " " raises nothing.
            value = CommentObject.SetText(Me, value)
            If MyBase.Text = value Then Exit Property
            MyBase.Text = value
            OnTextChanged(System.EventArgs.Empty)
        End Set
    End Property
    Protected Overridable Sub OnTextChanged(ByVal e As System.EventArgs)
        RaiseEvent _TextChanged(Me, e)
    End Sub
    Public Event _TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements INTERFACEs.IPointStreamCommentObject._TextChanged
    Public Overrides Property Selected() As Boolean
        Get
            ' A read-only label reports itself unselected even while the base flag is set, which
            ' also keeps OnDraw from drawing its dashed selection outline.
            If MyBase.Selected = False Then Return False
            If Me.ReadOnly Then Return False
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Deselecting commits the open edit through Accept; selecting does not open the
            ' editor.
            If value = MyBase.Selected Then Exit Property
            MyBase.Selected = value
            If Not value Then
                CommentObject.Accept(Me)
            End If
        End Set
    End Property
    Public Overrides Sub SetReadOnly(ByVal value As Boolean)
        MyBase.SetReadOnly(value)
        ' The base is updated first. CommentObject.SetReadOnly then sets the colour's alpha to 150
        ' for read-only and 255 otherwise, keeping its RGB.
        CommentObject.SetReadOnly(Me, value)
    End Sub

    Public Overrides ReadOnly Property DrawType() As DrawToolType
        Get
            Return Enums.DrawToolType.CommentLabel
        End Get
    End Property
#End Region

#Region "Interface Properties"
    Public Property PointToCarSystem1() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem1
    Public Property PointToCarSystem2() As System.Drawing.PointF Implements INTERFACEs.IPointStreamCommentObject.PointToCarSystem2
    Public Property Unique() As Boolean Implements INTERFACEs.IPointStreamCommentObject.Unique
    Public ReadOnly Property TextBox() As MarkTextBox Implements INTERFACEs.IPointStreamCommentObject.TextBox
        Get
            Return _TextBox
        End Get
    End Property
    Public ReadOnly Property AcceptButton() As Button Implements INTERFACEs.IPointStreamCommentObject.AcceptButton
        Get
            Return _AcceptButton
        End Get
    End Property
    Public ReadOnly Property CancelButton() As Button Implements INTERFACEs.IPointStreamCommentObject.CancelButton
        Get
            Return _CancelButton
        End Get
    End Property
    Public ReadOnly Property ColorButton() As Button Implements INTERFACEs.IPointStreamCommentObject.ColorButton
        Get
            Return _ColorButton
        End Get
    End Property
    ''' <summary>
    ''' Each label creates its own editor controls, and WithEvents wires their Click and KeyUp
    ''' events to the handlers below.
    ''' </summary>
    Private WithEvents _TextBox As New MarkTextBox
    Private WithEvents _AcceptButton As New Button
    Private WithEvents _CancelButton As New Button
    Private WithEvents _ColorButton As New Button
    Private Sub _AcceptButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _AcceptButton.Click
    End Sub
    Private Sub _CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _CancelButton.Click
    End Sub
    Private Sub _ColorButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ColorButton.Click
        ' Opens a colour dialog and, after it closes, commits the open edit.
        CommentObject.SetNewColor(Me)
    End Sub
    Private Sub _TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _TextBox.KeyUp
        ' Enter accepts the edit and Escape cancels it.
        CommentObject.OnTextBoxKeyUp(Me, e)
    End Sub
#End Region

#Region "Interface Methods"
    Public Sub ShowEdit(ByVal drawArea As System.Windows.Forms.Control) Implements INTERFACEs.IPointStreamCommentObject.ShowEdit
        ' Nothing happens if the editor is already visible.
        CommentObject.ShowEdit(Me, drawArea)
    End Sub
    Public Sub HideEdit() Implements INTERFACEs.IPointStreamCommentObject.HideEdit
        CommentObject.HideEdit(Me)
    End Sub
#End Region

End Class
