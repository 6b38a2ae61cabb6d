' Reads one stream part from a BinaryReader, given the owning IThermoStream.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamBinaryReader

        Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

    End Interface

End Namespace
