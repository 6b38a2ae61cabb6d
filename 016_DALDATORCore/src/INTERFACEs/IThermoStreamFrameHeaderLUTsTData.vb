' Contract for a frame header's LUT part that writes and reads itself in binary form. It also
' joins the range and emissivity contracts and can be disposed.
Imports System.IO

Namespace INTERFACEs

    ''' <summary>
    ''' Groups the range and emissivity parts; AdjustmentOnTrack also appears on
    ''' IThermalLongRangeProperty.
    ''' </summary>
    Public Interface IThermoStreamFrameHeaderLUTsTData
        Inherits IThermoStreamBinaryWriter, _
            IThermoStreamBinaryReader, _
            IThermoStreamFrameHeaderLUTsTRangeData, _
            IThermoStreamFrameHeaderLUTsTEmissivityData, _
            IDisposableEx

        ''' <summary>
        ''' Shadows hides the inherited WriteBinary members by name, so through this interface the
        ''' owning IThermoStream must be supplied.
        ''' </summary>
        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property AdjustmentOnTrack() As Boolean

    End Interface

End Namespace
