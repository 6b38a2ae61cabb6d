' A draw area whose templates create comment objects and a CommentList. Setting ActiveTool with a
' uniqueness flag records that flag, and OnDrawObjectCreated stamps it onto objects made while a
' real tool is active. When its list is a comment list, the area listens for text changes and
' copies the new text to every other selected object. A guard flag stops the re-entry that those
' copies cause.
Option Explicit On
Option Strict On

Imports DALDATOR.Core
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs

<System.ComponentModel.ToolboxItem(False)> _
Public Class DALDATORDrawAreaCommentFile
    Inherits DALDATORDrawAreaFile
    Implements IPointStreamViewerDrawArea

    Private _Unique As Boolean
    Private WithEvents _DrawList As IPointStreamCommentList

    '#########################################################################################################################
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Paint failures are handed to Basics.HandleException instead of escaping OnPaint.
        Try
            MyBase.OnPaint(e)
        Catch ex As Exception
            Basics.HandleException(Me, New ExConsoleException(ex))
        End Try
    End Sub

    Public Overloads Property ActiveTool(ByVal vUnique As Boolean) As DrawToolType Implements INTERFACEs.IPointStreamViewerDrawArea.ActiveTool
        Get
            Return MyBase.ActiveTool
        End Get
        Set(ByVal Value As DrawToolType)
            MyBase.ActiveTool = Value
            ' vUnique is remembered and applied to the objects drawn next with this tool.
            _Unique = vUnique
        End Set
    End Property

    ReadOnly Property Unique() As Boolean
        Get
            Return _Unique
        End Get
    End Property

    Overloads Overrides Property ActiveTool() As DrawToolType
        Get
            Return MyBase.ActiveTool
        End Get
        Set(ByVal Value As DrawToolType)
            MyBase.ActiveTool = Value
            ' Only a value at or below _Unknow clears the flag, so choosing any real tool keeps
            ' the previous Unique setting.
            If Value > DrawToolType._Unknow Then Exit Property
            _Unique = False
        End Set
    End Property

    '#########################################################################################################################

    Protected Overrides Sub OnDrawObjectCreated(ByVal e As Core.EventArgs.DrawObjectCreatedEventArgs)
        Dim DrawObjectComment As IPointStreamCommentObject
        Dim vCmt As IPointStreamCommentObject

        If Me.ActiveTool > DrawToolType._Unknow Then
            ' The created-event args are cast to DrawObjectEdittedEventArgs to reach the object
            ' collection, and each object is treated as a comment object.
            For Each vCmt In CType(e, Core.EventArgs.DrawObjectEdittedEventArgs).DrawObjects
                DrawObjectComment = vCmt
                DrawObjectComment.Unique = Unique
            Next
        End If

        MyBase.OnDrawObjectCreated(e)
    End Sub

    Sub New()
        ' Drawn objects are comments, as OnDrawObjectCreated and CommentList.Draw take them.
        DrawListTemplate = New CommentList
        DrawPointTemplate = New CommentPoint
        DrawLabelTemplate = New CommentLabel
        DrawRectangleTemplate = New CommentRectangle
        DrawLineTemplate = New CommentLine
        DrawEllipseTemplate = New CommentEllipse
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Clearing the WithEvents field detaches the text-change handler.
        _DrawList = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Private m_bWriteGuard As Boolean

    Private Sub _DrawList__DrawObjectTextChanged(ByVal sender As Object, ByVal e As Core.EventArgs.DrawObjectEventArgs) Handles _DrawList._DrawObjectTextChanged
        If m_bWriteGuard Then Return
        Try
            ' Setting Text on the other objects raises their _TextChanged back through the list,
            ' and the guard makes those nested calls return at once.
            m_bWriteGuard = True
            For Each IDrawObject As IDrawObject In MyBase.DrawList.Selection
                ' The object that changed keeps its text, and only the rest of the selection
                ' follows it.
                If IDrawObject Is e.DrawObject Then Continue For
                IDrawObject.Text = e.DrawObject.Text
            Next
        Finally
            m_bWriteGuard = False
        End Try
    End Sub

    Public Overrides Property DrawList() As Core.INTERFACEs.IDrawList
        Get
            Return MyBase.DrawList
        End Get
        Set(ByVal Value As Core.INTERFACEs.IDrawList)
            MyBase.DrawList = Value
            ' Only comment lists are hooked for text changes, while other lists are still passed
            ' to the base.
            If Not TypeOf Value Is IPointStreamCommentList Then Return
            _DrawList = CType(Value, IPointStreamCommentList)
        End Set
    End Property

End Class
