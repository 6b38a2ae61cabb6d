' Puts a serial or network link behind one set of calls. Callers open the port, write text, bytes
' or characters, and read either up to a terminator or in bulk. SendRequest pairs a write with a
' read up to readTo and wraps the result in a PortResponse. Events report changed settings, loss
' of the link and incoming data, and the Is and To property pairs let callers find the concrete
' port kind.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
''' <summary>
''' Port contract shared by serial and network ports; every read takes a timeout.
''' </summary>
Public Interface IPORT
    Inherits IDisposableEx
    '-- Open, Close
    Sub Open()
    Sub Close()

    '-- Write
    Overloads Sub Write(ByVal str As String)
    Overloads Sub Write(ByVal byteArray As Byte())
    Overloads Sub Write(ByVal charArray As Char())

    '-- ReadTo
    Function ReadTo(ByVal str As String, ByVal timeout As Integer) As String

    '-- SendRequest
    Function SendRequest(ByVal str As String, ByVal readTo As String, ByVal timeout As Integer) As PortResponse
    Function SendRequest(ByVal byteArray As Byte(), ByVal readTo As String, ByVal timeout As Integer) As PortResponse 'STD Parameter read
    Function SendRequest(ByVal charArray As Char(), ByVal readTo As String, ByVal timeout As Integer) As PortResponse 'STD Parameter write

    '-- Streaming
    Function ReadExisting(ByVal timeout As Integer) As String
    ''' <summary>
    ''' Takes a buffer size as well as a terminator, unlike ReadTo, which takes only the terminator.
    ''' </summary>
    Function ReadBurst(ByVal bufferSize As Integer, ByVal readTo As String, ByVal timeout As Integer) As String


#Region " Events "
    ''' <summary>
    ''' Event names begin with an underscore; handlers must use them as spelled.
    ''' </summary>
    Event _SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _Lost(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _DataReceived(ByVal sender As Object, ByVal e As PortDataReceivedEventArgs)
#End Region


#Region " Members callers reach through the interface "
    ReadOnly Property AvailablePorts As PortCollection
    ''' <summary>
    ''' Device and ParamDevice are both typed IDevice, and the contract does not say whether they
    ''' hold the same object.
    ''' </summary>
    Property Device As DALDATOR.Core.INTERFACEs.IDevice
    Property Devices As DeviceCollection
    ReadOnly Property DisplayText As String
    ReadOnly Property IsCOM As Boolean
    ReadOnly Property IsOpen As Boolean
    ReadOnly Property IsTCP As Boolean
    ReadOnly Property IsTCP_DALDATOR As Boolean
    Property Node As Object
    Property ParamDevice As IDevice
    ReadOnly Property ToCOM As IComPort
    ReadOnly Property ToTCP As ITcpPort
    ReadOnly Property ToTCP_DALDATOR As DaldatorTcpPort
    Property TreeNodeTemplate As DiscoverTreeNode
#End Region

End Interface
End Namespace
