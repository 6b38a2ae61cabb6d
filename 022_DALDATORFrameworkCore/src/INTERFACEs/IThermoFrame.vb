' Describes a thermo frame that turns temperatures, ranges, spot brightness, a palette and a LUT
' into colour arrays and point calibration tables, kept in a read-only property view.
Imports System.Drawing

Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  Public Interface IThermoFrame
    Inherits INTERFACEs.IThermoFrameProperty
    Inherits INTERFACEs.IThermoFrameEvent
    Inherits INTERFACEs.IBaseClassEx

    ''' <summary>
    ''' Pairs with the inherited freezed-changed event and with the Freezed and FreezedEnabled
    ''' getters.
    ''' </summary>
    Sub SetFreezed(value As Boolean)

    ''' <summary>
    ''' Returns its result typed as the read-only property view, so callers get the arrays without
    ''' the setter.
    ''' </summary>
    Function CalThermoArray(vSpotTemperature As Double, vTemperatureSubRange As Range, vTemperatureRange As Range,
                            vSpotBrightness As Byte, vPixelBrightnessRange As Range, vPaletteImpl As IPalette,
                            vLUTsT As ILUTsT) As INTERFACEs.IThermoFrameProperty

    ''' <summary>
    ''' IsDisposed is also declared on the property view with the same signature.
    ''' </summary>
    ReadOnly Property IsDisposed() As Boolean

  End Interface

  Public Interface IThermoFrameProperty

    ReadOnly Property Freezed() As Boolean
    ReadOnly Property FreezedEnabled() As Boolean
    ReadOnly Property ColorIndexRange() As Range
    ReadOnly Property PaletteImpl() As IPalette
    ReadOnly Property OutputPaletteColorArray() As Byte(,)
    ReadOnly Property OutputRedArray() As Byte()
    ReadOnly Property OutputGreenArray() As Byte()
    ReadOnly Property OutputBlueArray() As Byte()
    ReadOnly Property CalSpxlBpxlArray() As Point()
    ReadOnly Property CalIrgbBpxlArray() As Point()
    ReadOnly Property CalTlutBpxlArray() As Point()
    ReadOnly Property CalTlutSpxlArray() As Point()
    ReadOnly Property ThermoArray() As Integer()
    ReadOnly Property ElapsedMilliseconds() As Long
    ReadOnly Property LUTsT() As ILUTsT
    ReadOnly Property IsDisposed() As Boolean

  End Interface

End Namespace
