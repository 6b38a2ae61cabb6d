' Short-range frame payload that holds a finished RGB byte array, whereas the long-range form
' keeps Short temperatures and converts them when asked.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameDataShortRange
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property RGBArray() As Byte()
    End Interface

End Namespace
