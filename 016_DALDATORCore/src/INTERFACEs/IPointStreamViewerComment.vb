' Declares the comment mode of an offline point-stream viewer, on top of
' IPointStreamViewerOffline. It adds nudging of a comment selection, tool choice, loading and
' saving of a comment file, and fitting of comment bounds and draw objects to a draw area. It can
' also render comments into a bitmap, either over a user image or on a new image of a given size
' and background color. Most operations come as overload families: shorter forms drop the draw
' area size, zoom ranges, unique flag or file name. CommentFullFilename reports the active comment
' file.
Namespace INTERFACEs
Public Interface IPointStreamViewerComment
    Inherits IPointStreamViewerOffline

#Region "Settings"

#Region "Drawing"

#Region "MoveCommentSelection"

    ''' <summary>
    ''' Each move function takes a pixel step that defaults to 1 and returns a Boolean, and
    ''' MoveCommentSelectionPossible is exposed beside them as a read-only flag.
    ''' </summary>
    Function MoveCommentSelectionLeft(Optional ByVal deltaPixel As Integer = 1) As Boolean
    Function MoveCommentSelectionRight(Optional ByVal deltaPixel As Integer = 1) As Boolean
    Function MoveCommentSelectionUp(Optional ByVal deltaPixel As Integer = 1) As Boolean
    Function MoveCommentSelectionDown(Optional ByVal deltaPixel As Integer = 1) As Boolean
    ReadOnly Property MoveCommentSelectionPossible() As Boolean

#End Region


    Property ActiveTool() As Enums.DrawToolType
    ''' <summary>
    ''' ActiveTool has a plain form and a form indexed by a unique flag, and IsUnique reports a
    ''' read-only Boolean next to them.
    ''' </summary>
    Property ActiveTool(ByVal [unique] As Boolean) As Enums.DrawToolType
    ReadOnly Property IsUnique() As Boolean

#End Region

#End Region

#Region "Functions"

#Region "Load and Save"

    Function LoadCommentFile(ByVal commentsFile As String) As Boolean
    Function LoadCommentFile() As Boolean
    Function SaveCommentFile(ByVal commentsFile As String) As Boolean
    Function SaveCommentFile() As Boolean
    Sub FitCommentBounds()
    Sub FitCommentBounds(ByVal [unique] As Boolean)
    Sub FitCommentBounds(ByVal drawAreaSize As Size, ByVal carSystemRangeXzoom As Structures.RangeF, ByVal carSystemRangeYzoom As Structures.RangeF, ByVal [unique] As Boolean)
    Sub FitDrawObjects()
    Sub FitDrawObjects(ByVal [unique] As Boolean)
    Sub FitDrawObjects(ByVal drawAreaSize As Size, ByVal [unique] As Boolean)
    Sub FitDrawObjects(ByVal drawAreaSize As Size, ByVal carSystemRangeXzoom As Structures.RangeF, ByVal carSystemRangeYzoom As Structures.RangeF, ByVal [unique] As Boolean)

    Function CopyClipComment(ByVal userImage As Drawing.Bitmap) As Drawing.Bitmap
    Function CopyClipComment(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16, ByVal backGroundColor As Drawing.Color) As Drawing.Bitmap

#End Region

#End Region

#Region "Properties"
    '<Summary>Get True if is in Comment Mode.</Summary>
    ReadOnly Property IsCommentMode() As Boolean
    '<Summary>Get True if is in Zoom Mode.</Summary>
    ReadOnly Property IsZoomMode() As Boolean
    '<Summary>Gets Active comment Filename.</Summary>
    ReadOnly Property CommentFullFilename() As String
#End Region


End Interface
End Namespace
