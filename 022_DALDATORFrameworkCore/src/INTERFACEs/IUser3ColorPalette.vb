' Three-color palette configured through setters for a pyrometer range, a TMB range, a threshold
' range and a color schema index. It loads from and saves to IBaseSettings, and it exposes both
' Color values and a two-dimensional byte table.
Imports System.Drawing

Namespace INTERFACEs

    Public Interface IUser3ColorPalette

        Sub SetPyrometerRange(ByVal value As Structures.Range)
        Sub SetTMB(ByVal value As Structures.Range)
        Sub SetThresholdRange(ByVal value As Structures.Range)
        Sub SetColorSchemaIndex(ByVal value As Integer)
        Sub SetUser3ColorPaletteData(ByVal value As Structures.User3ColorPaletteData)
        Sub LoadFromSettings(ByVal vSettings As IBaseSettings)
        Sub SaveToSettings(ByVal vSettings As IBaseSettings)
        ''' <summary>
        ''' Jagged Color array with one inner array per schema, declared next to the integer
        ''' ColorSchemaIndex.
        ''' </summary>
        ReadOnly Property ColorSchemaArray() As Color()()
        ReadOnly Property ColorSchemaIndex() As Integer
        ReadOnly Property ColorByteArray() As Byte(,)
        ''' <summary>
        ''' The five colors run in this order: bottom-undefined, bottom, middle, top and
        ''' top-undefined, so the undefined colors sit outside Bottom and Top.
        ''' </summary>
        ReadOnly Property ColorBottomUndefined() As Color
        ReadOnly Property ColorBottom() As Color
        ReadOnly Property ColorMiddle() As Color
        ReadOnly Property ColorTop() As Color
        ReadOnly Property ColorTopUndefined() As Color
        ReadOnly Property User3ColorPaletteData() As Structures.User3ColorPaletteData
        Sub OnColorByteArrayChanged(ByVal e As System.EventArgs)
        Sub SetState()

    End Interface

End Namespace
