' Extends the offline viewer with comment editing. Comments are loaded from and saved to a comment
' file, and comment bounds and draw objects are fitted to a draw area and X/Y zoom ranges.
' Comments can also be copied into a bitmap, and the selected comment can be nudged by pixels. The
' active draw tool can be chosen, optionally per unique flag.
Namespace INTERFACEs

    Public Interface IPointStreamViewerComment
        Inherits IPointStreamViewerOffline

        'File Management:
        Function LoadCommentFile(ByVal commentsFile As String) As Boolean
        ''' <summary>
        ''' The parameterless load and save overloads take no path, leaving the file choice to the
        ''' implementer.
        ''' </summary>
        Function LoadCommentFile() As Boolean

        Function SaveCommentFile(ByVal commentsFile As String) As Boolean
        Function SaveCommentFile() As Boolean

        Sub FitCommentBounds()
        Sub FitCommentBounds(ByVal unique As Boolean)
        ''' <summary>
        ''' The widest overload passes the draw-area size and both zoom ranges explicitly, while the
        ''' shorter ones leave them out.
        ''' </summary>
        Sub FitCommentBounds(ByVal drawAreaSize As System.Drawing.Size, _
                             ByVal carSystemRangeXzoom As Structures.RangeF, _
                             ByVal carSystemRangeYzoom As Structures.RangeF, _
                             ByVal unique As Boolean)

        Sub FitDrawObjects()
        Sub FitDrawObjects(ByVal unique As Boolean)
        Sub FitDrawObjects(ByVal drawAreaSize As System.Drawing.Size, ByVal unique As Boolean)
        ''' <summary>
        ''' FitDrawObjects has four overloads, each adding one more explicit input: unique, then the
        ''' draw-area size, then both zoom ranges.
        ''' </summary>
        Sub FitDrawObjects(ByVal drawAreaSize As System.Drawing.Size, _
                           ByVal carSystemRangeXzoom As Structures.RangeF, _
                           ByVal carSystemRangeYzoom As Structures.RangeF, _
                           ByVal unique As Boolean)

        Function CopyClipComment(ByVal userImage As System.Drawing.Bitmap) As System.Drawing.Bitmap
        ''' <summary>
        ''' Width and height are UShort, so the requested bitmap is limited to 65535 pixels per
        ''' side.
        ''' </summary>
        Function CopyClipComment(ByVal imageWidth As UShort, _
                          ByVal imageHeight As UShort, _
                          ByVal backGroundColor As System.Drawing.Color) As System.Drawing.Bitmap

        ''' <summary>
        ''' deltaPixel defaults to 1, so a call without an argument nudges the selection by one
        ''' pixel in that direction.
        ''' </summary>
        Function MoveCommentSelectionLeft(Optional ByVal deltaPixel As Integer = 1) As Boolean
        Function MoveCommentSelectionRight(Optional ByVal deltaPixel As Integer = 1) As Boolean
        Function MoveCommentSelectionUp(Optional ByVal deltaPixel As Integer = 1) As Boolean
        Function MoveCommentSelectionDown(Optional ByVal deltaPixel As Integer = 1) As Boolean
        ReadOnly Property MoveCommentSelectionPossible() As Boolean

        Property [ActiveTool]() As Core.Enums.DrawToolType
        ''' <summary>
        ''' The parameterised ActiveTool reads or sets the tool for the side chosen by unique. The
        ''' plain property carries no such choice.
        ''' </summary>
        Property [ActiveTool](ByVal unique As Boolean) As Core.Enums.DrawToolType

        ReadOnly Property IsUnique() As Boolean
        ReadOnly Property IsCommentMode() As Boolean
        ReadOnly Property IsZoomMode() As Boolean

        ReadOnly Property CommentFullFilename() As String

    End Interface

End Namespace
