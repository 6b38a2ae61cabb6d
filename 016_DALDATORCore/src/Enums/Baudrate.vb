Namespace Enums
Public Enum Baudrate
    ''' <summary>
    ''' Each value equals the rate in its name, so the integer can be used directly.
    ''' </summary>
    Bd1200 = 1200
    Bd2400 = 2400
    Bd4800 = 4800
    Bd9600 = 9600
    Bd19200 = 19200
    Bd38400 = 38400
    Bd57600 = 57600

    Bd115200 = 115200
    Bd230400 = 230400
    Bd460800 = 460800
    Bd921600 = 921600

    Bd1000000 = 1000000
    Bd1500000 = 1500000
    Bd2250000 = 2250000
    Bd4500000 = 4500000
    ''' <summary>
    ''' No baud rate (unset or not found).
    ''' </summary>
    BdNONE = -1
End Enum
End Namespace
