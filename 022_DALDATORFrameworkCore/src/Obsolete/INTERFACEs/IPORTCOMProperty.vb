' Read-only port name and integer baud rate of a COM port.
Namespace Obsolete.INTERFACEs

    Public Interface IPORTCOMProperty

        ReadOnly Property PortName() As String
        ReadOnly Property BaudRate() As Integer

    End Interface

End Namespace
