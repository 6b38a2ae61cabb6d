Namespace INTERFACEs

    ''' <summary>
    ''' Control that shows and selects colour palettes: the palettes' own members (SetPalettesImpl,
    ''' PalettesImpl, User3ColorPalette, …) as a control.
    ''' </summary>
    Public Interface IPalettesControl
        Inherits IPalettes
    End Interface

End Namespace
