' Contract for the pyrometer part of a frame header. It writes and reads itself in binary form
' against an IThermoStream and exposes the spot temperature, unit, sub-range and spot geometry as
' read-only values.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderPyrometerData
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        ''' <summary>
        ''' Shadows hides the inherited WriteBinary by name, so only this two-argument form is
        ''' reachable through this interface.
        ''' </summary>
        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ''' <summary>
        ''' SpotLocation is a System.Drawing Point; MeasuringDistance, SpotDiameter and
        ''' SpotPercentage are Integers, so they hold no fractional part.
        ''' </summary>
        ReadOnly Property SpotTemperature() As Integer
        ReadOnly Property Unit() As Enums.TempUnit
        ReadOnly Property PyrometerSubRange() As Structures.Range
        ReadOnly Property MeasuringDistance() As Integer
        ReadOnly Property SpotDiameter() As Integer
        ReadOnly Property SpotLocation() As Point
        ReadOnly Property SpotPercentage() As Integer

    End Interface

End Namespace
