' Declares connection settings as Set method plus read-only property pairs: an IP held as Object,
' and port name, address and baud rate as enum values.
Namespace INTERFACEs
    Public Interface IPyroDifCommSettings

        Sub SetIP(ByVal vIP As Object)
        ReadOnly Property IP() As Object

        Sub SetPortName(ByVal vPortName As Enums.PortName)
        ReadOnly Property PortName() As Enums.PortName

        Sub SetAddress(ByVal vAddress As Enums.Address)
        ReadOnly Property Address() As Enums.Address

        Sub SetBaudrate(ByVal vBaudrate As Enums.Baudrate)
        ReadOnly Property Baudrate() As Enums.Baudrate

    End Interface
End Namespace
