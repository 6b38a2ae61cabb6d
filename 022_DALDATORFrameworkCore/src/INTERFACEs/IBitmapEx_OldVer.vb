' Declares a disposable bitmap holder with an owning Control, whose CreateBitmap takes source and
' destination bitmaps ByRef along with a target size.
Namespace INTERFACEs
    Public Interface IBitmapEx_OldVer : Inherits IDisposable

        Sub CreateBitmap(ByRef vSourceBitmap As System.Drawing.Bitmap, ByRef vDestBitmap As System.Drawing.Bitmap, ByVal vSize As System.Drawing.Size)
        Sub DeleteBitmap()
        ReadOnly Property Owner() As System.Windows.Forms.Control
        ReadOnly Property Bitmap() As System.Drawing.Bitmap

    End Interface
End Namespace
