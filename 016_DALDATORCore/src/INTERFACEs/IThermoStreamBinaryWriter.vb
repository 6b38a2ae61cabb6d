' Writes one stream part to a BinaryWriter; every writer must also report a Version.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamBinaryWriter
        Inherits IThermoStreamVersion

        Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )

    End Interface

End Namespace
