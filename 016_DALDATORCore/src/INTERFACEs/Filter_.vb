' Declares three small contracts. The first is a terminal that opens from string parameters, from
' port settings or from a port object, and returns a String from every Write. The second is a set
' of TCP port settings with an IP, a port number and a read-only byte form. The third is a
' stopwatch with a settable Interval.
Namespace INTERFACEs
Public Interface ITerminal
    Inherits IDisposableEx

    Sub Open(ByVal ParamArray param As String())
    Sub Open(ByVal portSettings As Obsolete2.INTERFACEs.IPortSettings)
    Sub Open(ByVal port As Obsolete2.INTERFACEs.IPORT)
    Function Write(ByVal str As String) As String
    Function Write(ByVal byteArray() As Byte) As String
    Function Write(ByVal charArray() As Char) As String
    Sub Close()

    ReadOnly Property PortTemplates() As Obsolete2.INTERFACEs.IPortTemplateCollection
    Property PORT() As Obsolete2.INTERFACEs.IPORT
    ReadOnly Property IsOpen() As Boolean

End Interface
End Namespace

Namespace INTERFACEs
Public Interface ITcpSettings
    Inherits Obsolete2.INTERFACEs.IPortSettings

    Property IP() As String
    Property Port() As Integer
    ReadOnly Property ByteArray() As Byte()

End Interface
End Namespace

Namespace INTERFACEs
Public Interface ISTOPWATCH

    Sub Start()
    ''' <summary>
    ''' Stop is in brackets because it is a Visual Basic keyword.
    ''' </summary>
    Sub [Stop]()
    Sub Reset()

    ReadOnly Property ElapsedNanoseconds() As Long
    ReadOnly Property IsRunning() As Boolean

    Property Interval() As Integer

End Interface
End Namespace
