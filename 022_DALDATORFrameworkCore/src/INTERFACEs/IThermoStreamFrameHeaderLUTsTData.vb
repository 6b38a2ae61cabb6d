' Bundles the per-frame LUT range and emissivity contracts with binary serialization and adds one
' adjustment-on-track flag. Each read or write also receives the owning IThermoStream.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderLUTsTData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IThermoStreamFrameHeaderLUTsTRangeData, IThermoStreamFrameHeaderLUTsTEmissivityData, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ReadOnly Property AdjustmentOnTrack() As Boolean

    End Interface

End Namespace
