' Visibility flags Ellipse 1, Text 2 and Image 4 combine to All 7; the aliases reuse these values.
Namespace Enums
Public Enum OsiFlagParam
    None = 0
    Ellipse = 1 << 0
    Text = 1 << 1
    Image = 1 << 2

    All = 7
    NichtSichtbar = None
    kreisSichtbar = Ellipse
    imageSichtbar = Image
    CaptionSichtbar = Text
    MultiSelect = 1 << 3
    Undefined = -1
    Unset = -2
End Enum
End Namespace
