' Frame geometry in the stream header: width, height and a BottomTop flag, read and written as
' binary together with the owning IThermoStream.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeaderFrameData : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ReadOnly Property BottomTop() As Boolean
        ReadOnly Property FrameHeight() As Integer
        ReadOnly Property FrameWidth() As Integer

    End Interface

End Namespace
