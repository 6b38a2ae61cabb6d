' Selects how trend data is drawn; the default value 0 means Lines.
Namespace Enums

    Public Enum TrendAppearanceMode As Integer
        Lines = 0
        Dots = 1
        Bars = 2
    End Enum

End Namespace
