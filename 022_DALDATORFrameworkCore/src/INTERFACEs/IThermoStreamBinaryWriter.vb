Imports System
Imports System.IO


Namespace INTERFACEs

  ''' <summary>
  ''' Interface for binary data instance.
  ''' </summary>
  Public Interface IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamVersion


    ''' <summary>
    ''' Writes the current data instance to file stream.
    ''' </summary>
    ''' <param name="vBinaryWriter">Binary file stream.</param>
    ''' <param name="vThermoStream">Thermo Stream</param>
    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)


  End Interface
End Namespace
