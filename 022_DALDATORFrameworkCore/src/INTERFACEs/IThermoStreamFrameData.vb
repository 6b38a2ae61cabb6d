' Frame payload holding a brightness byte array and a 16-bit temperature array, plus binary read
' and write.
Imports System
Imports System.IO


Namespace INTERFACEs
  ''' <summary>
  ''' Interface for binary data instance.
  ''' </summary>
  Public Interface IThermoStreamFrameData
    Inherits INTERFACEs.IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamBinaryReader
    Inherits INTERFACEs.IDisposableEx

    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As INTERFACEs.IThermoStream)

    ''' <summary>
    ''' Bright array
    ''' </summary>
    ReadOnly Property BrightArray As Byte()

    ''' <summary>
    ''' Default property, so data(palette) yields RGB bytes built with the given two-dimensional
    ''' palette table.
    ''' </summary>
    Default ReadOnly Property RGBArray(vPalette As Byte(,)) As Byte()
    ReadOnly Property TempArray As Int16()

  End Interface
End Namespace
