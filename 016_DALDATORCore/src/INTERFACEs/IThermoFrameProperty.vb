' Read-only results of a thermo frame calculation, the type CalThermoArray returns: freeze state,
' color index range and palette, the two-dimensional palette table, separate red, green and blue
' outputs, four Point arrays, the input temperatures, elapsed milliseconds and the LUTsT in use.
' Only getters are declared, so a caller cannot alter a result through this interface.
Namespace INTERFACEs

    Public Interface IThermoFrameProperty

        ReadOnly Property Freezed() As Boolean

        ReadOnly Property FreezedEnabled() As Boolean

        ReadOnly Property ColorIndexRange() As Structures.Range

        ReadOnly Property PaletteImpl() As IPalette
        ReadOnly Property OutputPaletteColorArray() As Byte(,)

        ''' <summary>
        ''' Three output color hues red, green or blue
        ''' </summary>
        ReadOnly Property OutputRedArray() As Byte()
        ReadOnly Property OutputGreenArray() As Byte()
        ReadOnly Property OutputBlueArray() As Byte()

        ReadOnly Property CalSpxlBpxlArray() As Point()

        ReadOnly Property CalIrgbBpxlArray() As Point()

        ReadOnly Property CalTlutBpxlArray() As Point()

        ReadOnly Property CalTlutSpxlArray() As Point()
        ''' <summary>
        ''' Input contains Temperatures
        ''' </summary>
        ReadOnly Property ThermoArray() As Integer()

        ReadOnly Property ElapsedMilliseconds() As Long

        ReadOnly Property LUTsT() As ILUTsT
        Overloads ReadOnly Property IsDisposed() As Boolean

    End Interface


End Namespace
