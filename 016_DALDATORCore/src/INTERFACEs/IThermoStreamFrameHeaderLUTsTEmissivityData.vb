' Per-frame emissivity record matching IThermalLongRangeProperty's Emissivity, EmissivityOnTrack
' and EmissivityErr, with an auto-find flag added, so emissivity state can be written and read
' back with each frame.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderLUTsTEmissivityData
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property EmissivityAutoFindEnabled() As Boolean
        ReadOnly Property Emissivity() As Integer
        ReadOnly Property EmissivityOnTrack() As Boolean
        ReadOnly Property EmissivityErr() As Boolean

    End Interface

End Namespace
