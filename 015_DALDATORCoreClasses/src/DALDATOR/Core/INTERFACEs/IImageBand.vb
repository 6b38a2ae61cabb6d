Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' Creates a transparent image of a given size, used as a band to draw on.
    ''' </summary>
    Public Interface IImageBand
        Function CreateTransparentImage(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16) As Bitmap
    End Interface

End Namespace
