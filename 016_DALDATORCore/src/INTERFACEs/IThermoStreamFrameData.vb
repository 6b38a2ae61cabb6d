' Frame payload of brightness bytes, palette-mapped RGB bytes and Short temperatures; like the
' other stream parts, it can be read and written.
Imports System.IO

Namespace INTERFACEs

    Public Interface IThermoStreamFrameData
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
        ''' Weil nur eine Farbe abgebildet wird, kommen Ausgabe und Eingabe 
        ''' überein
        ''' </summary>
        ReadOnly Property BrightArray() As Byte()

        ''' <summary>
        ''' This is the default property, so data(palette) yields the RGB bytes for that palette,
        ''' which is a Byte(,) like OutputPaletteColorArray.
        ''' </summary>
        Default ReadOnly Property RGBArray(ByVal vPalette As Byte(,)) As Byte()


        ReadOnly Property TempArray() As Short()

    End Interface

End Namespace
