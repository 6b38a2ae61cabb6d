Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' Padding around the drawn car-system image.
    ''' </summary>
    Public Interface IImagePadding
        Property Padding() As Padding
        Sub SetPadding(ByVal value As Padding)
    End Interface

End Namespace
