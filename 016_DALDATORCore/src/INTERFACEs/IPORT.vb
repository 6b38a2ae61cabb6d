' Port contract that doesn't depend on the transport: open, write strings, bytes or chars, read
' text with ReadExisiting, and close, plus events for a lost port and for changed settings.
' PortType gives the concrete kind, and ToCOM, ToTCP and ToUDP give typed views, with UDP also
' typed as ITcpPort.
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
    Public Interface IPORT
        Inherits IDisposableEx

        Overloads Sub Open()
        Overloads Sub Write(str As String)
        Overloads Sub Write(byteArray As Byte())
        Overloads Sub Write(charArray As Char())

        Function ReadExisiting() As String
        Overloads Sub Close()

        Event _Lost(sender As Object, e As System.EventArgs)
        Event _SettingsChanged(sender As Object, e As System.EventArgs)

        Property Settings() As IPortSettings


        Property ReadTimeout() As Integer

        ReadOnly Property IsOpen() As Boolean
        ReadOnly Property BytesToRead() As Integer

        Property Device() As Object
        ReadOnly Property PortType() As PortType


        ReadOnly Property ToCOM() As IComPort
        ReadOnly Property ToTCP() As ITcpPort
        ReadOnly Property ToUDP() As ITcpPort
    End Interface
End Namespace
