' Per-frame range record carrying the same five range flags as IThermalLongRangeProperty, plus
' whether auto-range was on and the selected index, so range state travels with each recorded
' frame.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameHeaderLUTsTRangeData
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property AutoRangeEnabled() As Boolean
        ReadOnly Property SelectedIndex() As Integer
        ReadOnly Property RangeOnTrack() As Boolean
        ReadOnly Property RangeOVER() As Boolean
        ReadOnly Property RangeUPPER() As Boolean
        ReadOnly Property RangeUNDER() As Boolean
        ReadOnly Property RangeLOW() As Boolean

    End Interface

End Namespace
