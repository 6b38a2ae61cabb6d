' Declares a colour palette configured from three ranges (pyrometer, TMB and threshold), set
' through the Set methods. It yields five band colours, a jagged colour-schema table with a
' selected index, and a two-dimensional byte grid. Its state is stored to and loaded from an
' IBaseSettings object. Changes to the byte grid are announced through OnColorByteArrayChanged and
' its event.
Imports DALDATOR.Core.Structures
Imports System.Drawing
Imports DALDATOR.Core.EventArgs
Namespace INTERFACEs
    Public Interface IUser3ColorPalette

        'RANGES
        'TMB
        ReadOnly Property ColorBottomUndefined() As Color
        'ThresholdRange
        ReadOnly Property ColorBottom() As Color
        'PyrometerRange
        ReadOnly Property ColorMiddle() As Color
        'ThresholdRange
        ReadOnly Property ColorTop() As Color
        'TMB
        ReadOnly Property ColorTopUndefined() As Color

        ReadOnly Property User3ColorPaletteData() As User3ColorPaletteData

        ReadOnly Property ColorSchemaArray() As Color()()
        ReadOnly Property ColorSchemaIndex() As Integer
        ReadOnly Property ColorByteArray() As Byte(,)

        ''' <summary>
        ''' Every property here is read-only, so all state changes go through these Set methods
        ''' rather than property assignment.
        ''' </summary>
        Sub SetPyrometerRange(ByVal value As Range)
        Sub SetTMB(ByVal value As Range)
        Sub SetThresholdRange(ByVal value As Range)
        Sub SetColorSchemaIndex(ByVal value As Integer)
        Sub SetUser3ColorPaletteData(ByVal value As User3ColorPaletteData)

        Sub OnColorByteArrayChanged(ByVal e As System.EventArgs)

        Sub LoadFromSettings(ByVal vSettings As IBaseSettings)
        Sub SaveToSettings(ByVal vSettings As IBaseSettings)

        'MODUL SATE
        Sub SetState()
        ''' <summary>Raised when the user changes the palette's colour bytes (023 User3ColorPalette).</summary>
        Event _EColorByteArrayChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Interface
End Namespace
