' Per-frame header that combines LUTsT and pyrometer header data with the sample date, thermal
' range mode, temperature sub-range and RangeLut. The same RangeLut and ThermalRangeMode are
' exposed by the long-range GUI property interface.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeader
        Inherits IThermoStreamBinaryWriter, _
            IThermoStreamBinaryReader, _
            IThermoStreamFrameHeaderLUTsTData, _
            IThermoStreamFrameHeaderPyrometerData, _
            IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property SampleDate() As Date
        ReadOnly Property ThermalRangeMode() As Enums.ThermalRangeMode
        ReadOnly Property TemperatureSubRange() As Structures.Range
        ReadOnly Property RangeLut() As Structures.Range

    End Interface

End Namespace
