Imports System
Imports System.IO


Namespace INTERFACEs

  ''' <summary>
  ''' Interface for binary data instance.
  ''' </summary>
  Public Interface IThermoStreamBinaryReader


    ''' <summary>
    ''' Writes the current data instance to file stream.
    ''' </summary>
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As IThermoStream)


  End Interface
End Namespace
