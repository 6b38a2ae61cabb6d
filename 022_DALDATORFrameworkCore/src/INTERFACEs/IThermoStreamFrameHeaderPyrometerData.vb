' Holds the pyrometer readings carried in a frame header: spot temperature with its unit, the
' sub-range, measuring distance, spot diameter, location and percentage. It is serialized as
' binary, with the owning IThermoStream passed to each call.
Imports System.Drawing
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderPyrometerData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ''' <summary>
        ''' Whole-number temperature that carries no unit of its own, so read it together with Unit.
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
