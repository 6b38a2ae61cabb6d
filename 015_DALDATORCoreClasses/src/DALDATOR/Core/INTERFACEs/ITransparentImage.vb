Namespace Global.System.Drawing

    ''' <summary>
    ''' Background colour and clip area of an image drawn transparently.
    ''' </summary>
    Public Interface ITransparentImage
        Property BackColor() As Color
        Sub SetClipBackColor(ByVal value As Color)
        Sub SetClipRectangle(ByVal value As Rectangle)
    End Interface

End Namespace
