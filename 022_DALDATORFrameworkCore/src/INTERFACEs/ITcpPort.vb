Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  '''<summary>Presents the windows communication portstream that supports reading and writing.</summary>
  Public Interface ITcpPort
    Inherits IPORT

    Sub Open()
    ''' <summary>
    ''' The Write overloads accept a string, bytes or chars. None returns a reply, unlike
    ''' ITerminal.Write.
    ''' </summary>
    Sub Write(str As String)
    Sub Write(byteArray As Byte())
    Sub Write(charArray As Char())
    Sub Close()

    ReadOnly Property IsOpen As Boolean

  End Interface

End Namespace
