' Holds comment draw objects and relays their text edits. Add and Insert subscribe to each
' object's _TextChanged, Remove unsubscribes, and OnDrawObjectTextChanged re-raises the change as
' _DrawObjectTextChanged with the list as sender. Type names are looked up in the executing
' assembly first, then in the base list. Before the base drawing runs, every unselected comment is
' passed to CommentObject.Accept. The draw area size is stored with the base data under the key
' "SavedDrawAreaSize", so SaveToStream and LoadFromStream must stay in step.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Graphics
Imports DALDATOR.Core.INTERFACEs

<Serializable()> Public Class CommentList
    Inherits DrawList
    Implements IPointStreamCommentList

    Public Event _DrawObjectTextChanged(ByVal sender As Object, ByVal e As DrawObjectEventArgs) Implements IPointStreamCommentList._DrawObjectTextChanged

    Public Sub New()
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    Public Overrides Sub GetObjectData(ByVal vInfo As System.Runtime.Serialization.SerializationInfo, ByVal vContext As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(vInfo, vContext)
    End Sub

    Protected Overrides Function createDrawObject(ByVal fullTypename As String) As DrawObject
        'createDrawObjects User related Classes
        Dim DrawObject As DrawObject
        ' CreateInstance returns Nothing when the name is not found in this assembly, so unknown
        ' types fall through to the base factory.
        DrawObject = CType( _
            System.Reflection.Assembly.GetExecutingAssembly.CreateInstance(fullTypename), DrawObject)
        If Not DrawObject Is Nothing Then Return DrawObject
        Return MyBase.createDrawObject(fullTypename)
    End Function

    Public Overrides Function ShowPropertiesDialog(ByVal vParent As System.Windows.Forms.IWin32Window) As Boolean

        Dim SelectedObjects As IDrawObject() = Selection

        If SelectedObjects Is Nothing Then Return False
        If SelectedObjects.Length = 0 Then Return False

        ' Only the first selected object opens its editor, and vParent must be a Control or the
        ' cast throws.
        CType(SelectedObjects(0), IPointStreamCommentObject).ShowEdit(CType(vParent, System.Windows.Forms.Control))
        Return True
    End Function

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        Dim vCmt As IPointStreamCommentObject
        ' Each item is cast to IPointStreamCommentObject, so the list expects to hold only comment
        ' objects.
        For Each vCmt In Items
            ' Selected comments are skipped, so only objects not currently selected are passed to
            ' Accept before painting.
            If vCmt.Selected = False Then DALDATOR.Core.Classes.CommentObject.Accept(vCmt)
        Next
        MyBase.Draw(g)
    End Sub

    Public Overrides Sub Add(ByVal drawObject As DALDATOR.Core.INTERFACEs.IDrawObject)
        MyBase.Add(drawObject)
        ' The null check comes after the base call, so Nothing still reaches the base list but is
        ' never subscribed. A non-comment object makes the cast throw after it has already been
        ' added.
        If drawObject Is Nothing Then Return
        AddHandler CType(drawObject, IPointStreamCommentObject)._TextChanged, AddressOf OnDrawObjectTextChanged
    End Sub

    Public Overrides Sub Insert(ByVal DrawObject As DALDATOR.Core.INTERFACEs.IDrawObject)
        MyBase.Insert(DrawObject)
        If DrawObject Is Nothing Then Return
        AddHandler CType(DrawObject, IPointStreamCommentObject)._TextChanged, AddressOf OnDrawObjectTextChanged
    End Sub

    Protected Overrides Sub Remove(ByVal drawObject As DALDATOR.Core.Classes.DrawObject)
        MyBase.Remove(drawObject)
        If drawObject Is Nothing Then Return
        ' Unsubscribing mirrors Add and Insert, so a removed object no longer raises events
        ' through this list.
        RemoveHandler CType(drawObject, IPointStreamCommentObject)._TextChanged, AddressOf OnDrawObjectTextChanged
    End Sub

    Protected Overridable Sub OnDrawObjectTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The list replaces the original sender, and the changed object travels in the event args
        ' instead.
        RaiseEvent _DrawObjectTextChanged(Me, New DrawObjectEventArgs(CType(sender, IDrawObject)))
    End Sub

#Region " Saved Draw Area Size "

    Private _SavedDrawAreaSize As Size

    Public Property SavedDrawAreaSize() As Size Implements IPointStreamCommentList.SavedDrawAreaSize
        Get
            Return _SavedDrawAreaSize
        End Get
        Set(ByVal Value As Size)
            _SavedDrawAreaSize = Value
        End Set
    End Property

    Public Overrides Sub SaveToStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo)
        MyBase.SaveToStream(vInfo)
        vInfo.AddValue("SavedDrawAreaSize", SavedDrawAreaSize)
    End Sub
    Public Overrides Sub LoadFromStream(ByVal vInfo As System.Runtime.Serialization.SerializationInfo)
        MyBase.LoadFromStream(vInfo)
        ' GetValue throws when the key is absent, so only data written by this class's
        ' SaveToStream can be loaded here.
        SavedDrawAreaSize = CType( _
            vInfo.GetValue("SavedDrawAreaSize", GetType(Size)), _
            System.Drawing.Size)
    End Sub

#End Region

End Class
