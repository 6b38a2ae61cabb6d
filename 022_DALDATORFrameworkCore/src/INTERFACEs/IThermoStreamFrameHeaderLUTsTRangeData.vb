' Describes the measurement range state in a frame header's LUT data, read and written as binary
' alongside the owning IThermoStream.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderLUTsTRangeData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ReadOnly Property AutoRangeEnabled() As Boolean
        ''' <summary>
        ''' Integer index of the chosen range, exposed next to the auto-range flag and four separate
        ''' range-status Booleans rather than one combined value.
        ''' </summary>
        ReadOnly Property SelectedIndex() As Integer
        ReadOnly Property RangeOnTrack() As Boolean
        ReadOnly Property RangeOVER() As Boolean
        ReadOnly Property RangeUPPER() As Boolean
        ReadOnly Property RangeUNDER() As Boolean
        ReadOnly Property RangeLOW() As Boolean

    End Interface

End Namespace
