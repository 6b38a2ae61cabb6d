' Declares a port abstraction with open and close, writes of a string, bytes or chars, and reads
' of the existing text. It also carries settings, a read timeout, an untyped Device, a port type,
' and lost and settings-changed events.
Imports System.IO.Ports


Namespace INTERFACEs

Public Interface IPORT
  Inherits IDisposableEx


#Region "Events"

  Event _Lost(ByVal sender As Object, ByVal e As System.EventArgs)
  Event _SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "properties"

  Property Settings() As IPortSettings

  ReadOnly Property IsOpen() As Boolean
  ReadOnly Property BytesToRead() As Integer

  Property Device() As Object
  ReadOnly Property PortType() As Core.Enums.PortType


  Overloads Sub Open()
  Overloads Sub Close()
  Overloads Sub Write(ByVal str As String)
  Overloads Sub Write(ByVal byteArray() As Byte)
  Overloads Sub Write(ByVal charArray() As Char)


#Region "read"
  Function ReadExisiting() As String
#End Region

#End Region

#Region "time out"

  ''' <summary>
  ''' Indicates the read time out
  ''' </summary>
  Property ReadTimeout() As Integer

#End Region


  ''' <summary>
  ''' ToTCP and ToUDP both return ITcpPort, so code that handles either port uses the same contract.
  ''' </summary>
  ReadOnly Property ToCOM() As IComPort
  ReadOnly Property ToTCP() As ITcpPort
  ReadOnly Property ToUDP() As ITcpPort

End Interface
End Namespace
