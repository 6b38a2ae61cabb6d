' Describes the emissivity state held in a frame header's LUT data: an auto-find flag, an integer
' emissivity value, and on-track and error flags. It is read and written as binary, with the
' owning IThermoStream passed to each call.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderLUTsTEmissivityData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ReadOnly Property EmissivityAutoFindEnabled() As Boolean
        ReadOnly Property Emissivity() As Integer
        ReadOnly Property EmissivityOnTrack() As Boolean
        ReadOnly Property EmissivityErr() As Boolean

    End Interface

End Namespace
