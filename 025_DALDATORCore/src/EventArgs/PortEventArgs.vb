' Port event arguments: one carries no data and only signals received data, as TcpPort raises it;
' the other names the port.
Namespace EventArgs
Public Class PortDataReceivedEventArgs
    Inherits System.EventArgs

    Public Sub New()
    End Sub

End Class
Public Class PortEventArgs
    Inherits System.EventArgs
    Public Port As DALDATOR.Core.INTERFACEs.IPORT

    Public Sub New(ByVal port As DALDATOR.Core.INTERFACEs.IPORT)
        Me.Port = port
    End Sub

End Class
End Namespace
