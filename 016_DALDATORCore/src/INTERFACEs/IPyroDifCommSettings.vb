' Each communication setting is written through a Set Sub and read through a read-only property;
' IP is typed Object, while port, address and baud rate are enums.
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
