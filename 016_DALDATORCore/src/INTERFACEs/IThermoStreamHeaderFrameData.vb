Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamHeaderFrameData
        Inherits IThermoStreamBinaryWriter, IThermoStreamBinaryReader, IDisposableEx

        Shadows Sub WriteBinary( _
            ByVal vBinaryWriter As BinaryWriter, _
            ByVal vThermoStream As IThermoStream _
        )
        Shadows Sub ReadBinary( _
            ByVal vBinaryReader As BinaryReader, _
            ByVal vThermoStream As IThermoStream _
        )

        ''' <summary>
        ''' BottomTop has the same meaning as the vBottomTop parameter of
        ''' IThermoDisplay.SetBitmapByteArray.
        ''' </summary>
        ReadOnly Property BottomTop() As Boolean

        ''' <summary>
        ''' Das ist die Breite der Thermalgrafik/Messung und nicht die Breite des Bildes das 
        ''' der Computer erstellt. Damit man die Daten und die Grafik aufeinander abstimmen kann. 
        ''' </summary>
        ReadOnly Property FrameHeight() As Integer

        ReadOnly Property FrameWidth() As Integer

    End Interface

End Namespace
