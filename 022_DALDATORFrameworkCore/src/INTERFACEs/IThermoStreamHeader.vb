' Stream-level header that joins frame geometry and pyrometer identity data with recording
' metadata: ROI file name, start and stop dates, frame count and frame rate, all serialized as
' binary.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeader : Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IThermoStreamHeaderFrameData, IThermoStreamHeaderPyrometerData, IDisposableEx

        Sub WriteBinary(ByVal vBinaryWriter As BinaryWriter, ByVal vThermoStream As IThermoStream)
        Sub ReadBinary(ByVal vBinaryReader As BinaryReader, ByVal vThermoStream As IThermoStream)
        ''' <summary>
        ''' Only member here that sets StopDate and FrameCount, which are otherwise read-only, so
        ''' both change in one call.
        ''' </summary>
        Sub SetStopData(ByVal vStopDate As Date, ByVal vFrameCount As Integer)
        ReadOnly Property RoiFullFilename() As String
        ReadOnly Property StartDate() As Date
        ReadOnly Property StopDate() As Date
        ReadOnly Property FrameCount() As Integer
        ReadOnly Property FrameRate() As Double

    End Interface

End Namespace
