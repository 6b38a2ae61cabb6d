Namespace INTERFACEs

    ''' <summary>
    ''' Control that shows and selects colour palettes.
    ''' </summary>
    Public Interface IPalettesControl
        Sub SetPalettesImpl(ByVal vPalettesImpl As IPalettes)
        ReadOnly Property PalettesImpl() As IPalettes
        ReadOnly Property User3ColorPalette() As IUser3ColorPalette
    End Interface

End Namespace
