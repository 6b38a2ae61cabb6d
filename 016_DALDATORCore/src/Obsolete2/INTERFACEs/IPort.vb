Imports System.Windows.Forms
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs

Namespace Obsolete2.INTERFACEs

    ''' <summary>
    ''' Basisinterface des IMPACports
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IPORT
        Inherits DALDATOR.Core.INTERFACEs.IDisposableEx

        ''' <summary>
        ''' Opens the port
        ''' </summary>
        ''' <remarks></remarks>
        Sub Open()

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="str">message as string</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal str As String)

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="byteArray">message as bytes</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal byteArray As Byte())

        ''' <summary>
        ''' Writes to the port
        ''' </summary>
        ''' <param name="charArray">message as chars</param>
        ''' <remarks></remarks>
        Overloads Sub Write(ByVal charArray As Char())


        ''' <summary>Reads only the received data until timeout</summary>
        ''' <remarks></remarks>
        Function ReadExisiting() As String

        ''' <summary>
        ''' Closes the port
        ''' </summary>
        ''' <remarks></remarks>
        Sub Close()

        ''' <summary>
        ''' According to ITcpPort.IsOpen, a TCP port raises this when reading IsOpen finds the
        ''' connection offline.
        ''' </summary>
        Event _Lost(ByVal sender As Object, ByVal e As System.EventArgs)

        Event _SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' Gets or Sets the connection settings, if connection is Open/Online, access will cause IPortSettings.Clone aka copy of portsettings
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Settings() As IPortSettings

        ''' <summary>
        ''' Gets or Sets the readtimeout
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property ReadTimeout As Integer

        ''' <summary>
        ''' Returns true if port is online
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property IsOpen() As Boolean

        ''' <summary>
        ''' Returns the count of received bytes
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property BytesToRead As Integer

        ''' <summary>
        ''' Gets or sets the whole comport device
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Device() As Object

        ''' <summary>
        ''' Shows which of ToCOM, ToTCP or ToUDP applies to this port.
        ''' </summary>
        ReadOnly Property PortType As DALDATOR.Core.Enums.PortType

        ReadOnly Property ToCOM As IComPort

        ReadOnly Property ToTCP As ITcpPort

        ''' <summary>
        ''' Typed as ITcpPort, so UDP and TCP ports share one interface.
        ''' </summary>
        ReadOnly Property ToUDP As ITcpPort

    End Interface

End Namespace
