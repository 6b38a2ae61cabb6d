' Long-range payload stores a 16-bit temperature array only; brightness and RGB bytes come from
' conversion functions, the RGB one taking a palette table.
Imports System
Imports System.IO

Namespace INTERFACEs
  ''' <summary>
  ''' Interface for binary data instance.
  ''' </summary>
  Public Interface IThermoStreamFrameDataLongRange
    Inherits INTERFACEs.IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamBinaryReader
    Inherits INTERFACEs.IDisposableEx

    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As INTERFACEs.IThermoStream)

    ReadOnly Property TempArray As Int16()

    Function TempArrayToBrightArray() As Byte()
    Function TempArrayToRGBArray(vPalette As Byte(,)) As Byte()

  End Interface
End Namespace
