' Disposable terminal that opens from string parameters, port settings or a port object, and
' writes strings, bytes or chars, returning a String for each write.
Imports System.ComponentModel

Namespace INTERFACEs

  Public Interface ITerminal
    Inherits IDisposableEx

    Overloads Sub Open(ParamArray param() As String)
    Overloads Sub Open(portSettings As IPortSettings)
    Overloads Sub Open(port As IPORT)

    Function Write(str As String) As String
    Function Write(byteArray As Byte()) As String
    Function Write(charArray As Char()) As String
    Sub Close()

    ReadOnly Property PortTemplates() As IPortTemplateCollection
    Property PORT() As IPORT

    ReadOnly Property IsOpen() As Boolean

  End Interface

End Namespace
