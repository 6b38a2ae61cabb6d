' A stored frame is a header plus data, and each part is read and written on its own. The Shadows
' redeclarations hide the inherited members without removing them, so an implementer must cover
' both, for example within one Implements clause.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrame
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ReadOnly Property ThermoFrameHeader() As IThermoStreamFrameHeader
        ReadOnly Property ThermoFrameData() As IThermoStreamFrameData
    End Interface

End Namespace
