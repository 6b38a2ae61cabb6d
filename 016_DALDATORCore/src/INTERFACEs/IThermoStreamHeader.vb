' File-level header that combines frame geometry and pyrometer data with start and stop dates,
' frame count, frame rate and a RoiFullFilename. SetStopData is the only setter, and it fills
' StopDate and FrameCount in a single call.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeader
        Inherits IThermoStreamBinaryWriter, _
            IThermoStreamBinaryReader, _
            IThermoStreamHeaderFrameData, _
            IThermoStreamHeaderPyrometerData, _
            IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        Sub SetStopData( _
            ByVal vStopDate As Date, _
            ByVal vFrameCount As Integer _
        )

        ReadOnly Property RoiFullFilename() As String

        ReadOnly Property StartDate() As Date
        ReadOnly Property StopDate() As Date
        ReadOnly Property FrameCount() As Integer
        ReadOnly Property FrameRate() As Double

    End Interface

End Namespace
