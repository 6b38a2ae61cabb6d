Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameDataLongRange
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
        ''' Declared as functions, where IThermoStreamFrameData has properties for the same data.
        ''' </summary>
        Function TempArrayToBrightArray() As Byte()
        ''' <summary>
        ''' The temperatur data are transformed into the output of a full color range.
        ''' </summary>
        Function TempArrayToRGBArray(ByVal vPalette As Byte(,)) As Byte()

        ''' <summary>
        ''' Short limits each stored temperature to -32768..32767.
        ''' </summary>
        ReadOnly Property TempArray() As Short()
    End Interface

End Namespace
