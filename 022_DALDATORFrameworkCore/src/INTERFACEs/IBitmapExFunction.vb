' Declares bitmap operations: saving to a file in a given ImageFormat with a Boolean result,
' copying a clip, resizing, and moving pixel data in and out through byte arrays.
Namespace INTERFACEs
    Public Interface IBitmapExFunction

#Region "Functions"

        Function SaveImage(ByVal vFullFilename As String, ByVal vFormat As System.Drawing.Imaging.ImageFormat) As Boolean
        Function CopyClip() As System.Drawing.Bitmap
        Sub SetBitmapSize(ByVal vWidth As Integer, ByVal vHeight As Integer)
        ''' <summary>
        ''' ByRef lets an implementation reassign the caller's variable itself, not only change the
        ''' object or array it refers to.
        ''' </summary>
        Sub SetBitmap(ByRef vBitmap As System.Drawing.Bitmap)
        Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByVal vBottomTop As Boolean)
        Sub SetBitmapByteArray(ByRef vByteArray() As Byte, ByRef vRedArray() As Byte, ByRef vGreenArray() As Byte, ByRef vBlueArray() As Byte, ByVal vBottomTop As Boolean)
        Sub GetBimapByteArray(ByRef vByteArray() As Byte)
        Sub ClearBitmapByteArray(ByVal vColor As System.Drawing.Color)
        Sub ClearBitmapByteArray()

#End Region

    End Interface 'IBitmapExFunction

End Namespace
