' Device identity stored in the stream header: video norm, serial number, name, thermal-imaging
' support and a LUTs answer string. Each is read and written as binary with the owning
' IThermoStream.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeaderPyrometerData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ReadOnly Property VideoNorm() As String
        ReadOnly Property Serialnumber() As String
        ReadOnly Property Name() As String
        ReadOnly Property ThermalImagingSupported() As Boolean
        ReadOnly Property LutsUppAnswer() As String

    End Interface

End Namespace
