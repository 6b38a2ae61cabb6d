' Trend channel built on IOsiChannel that takes dated Single samples and exposes a Bitmap. It has
' members to invalidate, draw and refresh that bitmap, plus a flag saying a refresh is required.
Imports System.Drawing

Namespace INTERFACEs

    Public Interface ITrendChannel : Inherits IOsiChannel

        Sub SetSample(ByVal [date] As Date, ByVal value As Single)
        Sub Refresh()
        Function RefreshImage() As Bitmap
        Sub InvalidateImage()
        Sub DrawImage()
        ReadOnly Property Image() As Bitmap
        ReadOnly Property RefreshImageRequired() As Boolean

    End Interface

End Namespace
