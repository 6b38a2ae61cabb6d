' Short-range payload holds a single RGB byte array and, unlike the long-range variant, no
' temperature array.
Imports System
Imports System.IO


Namespace INTERFACEs
  ''' <summary>
  ''' Interface for binary data instance.
  ''' </summary>
  Public Interface IThermoStreamFrameDataShortRange
    Inherits INTERFACEs.IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamBinaryReader
    Inherits INTERFACEs.IDisposableEx

    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As INTERFACEs.IThermoStream)

    ''' <summary>
    ''' Not indexed by palette, unlike the general frame data's RGB property.
    ''' </summary>
    ReadOnly Property RGBArray As Byte()

  End Interface
End Namespace
