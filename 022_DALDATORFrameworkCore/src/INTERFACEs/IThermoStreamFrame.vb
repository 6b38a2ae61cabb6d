' One thermo stream frame: a header plus a data block, each written and read as binary against the
' owning stream.
Imports System.IO

Namespace INTERFACEs

  Public Interface IThermoStreamFrame
    Inherits INTERFACEs.IThermoStreamBinaryWriter
    Inherits INTERFACEs.IThermoStreamBinaryReader
    Inherits INTERFACEs.IDisposableEx

    ''' <summary>
    ''' Repeats the inherited signatures, so these shadow them; one method can implement both
    ''' through a multi-target Implements clause.
    ''' </summary>
    Sub WriteBinary(vBinaryWriter As BinaryWriter, vThermoStream As INTERFACEs.IThermoStream)
    Sub ReadBinary(vBinaryReader As BinaryReader, vThermoStream As INTERFACEs.IThermoStream)

    ''' <summary>
    ''' Gets record head.
    ''' </summary>
    ReadOnly Property ThermoFrameHeader           As INTERFACEs.IThermoStreamFrameHeader


    ''' <summary>
    ''' Gets record phase.
    ''' </summary>
    ReadOnly Property ThermoFrameData             As INTERFACEs.IThermoStreamFrameData

  End Interface
End Namespace
