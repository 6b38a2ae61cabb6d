' Trend channel that takes timestamped Single samples and renders them to a Bitmap, with separate
' refresh, invalidate and draw calls and a RefreshImageRequired flag.
Namespace INTERFACEs

    Public Interface ITrendChannel
        Inherits IOsiChannel

        Sub SetSample(ByVal [date] As System.DateTime, _
                      ByVal value As Single)

        Sub Refresh()
        Function RefreshImage() As Bitmap
        Sub InvalidateImage()
        Sub DrawImage()

        ReadOnly Property Image As Bitmap

        ReadOnly Property RefreshImageRequired As Boolean


    End Interface

End Namespace
