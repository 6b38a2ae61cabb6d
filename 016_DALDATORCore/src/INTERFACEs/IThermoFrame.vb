' SetFreezed changes the state read through Freezed, and CalThermoArray combines spot temperature
' and brightness, temperature and brightness ranges, a palette and LUTsT into a result typed as
' IThermoFrameProperty.
Namespace INTERFACEs
    Public Interface IThermoFrame
        Inherits IThermoFrameProperty, IThermoFrameEvent, IBaseClassEx

        Sub SetFreezed(ByVal value As Boolean)

        Function CalThermoArray( _
            ByVal vSpotTemperature As Double, _
            ByVal vTemperatureSubRange As Structures.Range, _
            ByVal vTemperatureRange As Structures.Range, _
            ByVal vSpotBrightness As Byte, _
            ByVal vPixelBrightnessRange As Structures.Range, _
            ByVal vPaletteImpl As IPalette, _
            ByVal vLUTsT As ILUTsT _
        ) As IThermoFrameProperty

        ReadOnly Property IsDisposed() As Boolean
    End Interface
End Namespace
