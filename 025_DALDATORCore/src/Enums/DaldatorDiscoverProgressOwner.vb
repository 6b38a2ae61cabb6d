' Two named values, Baudrate and Address, numbered 0 and 1 in declaration order.
Namespace Enums
Public Enum DaldatorDiscoverProgressOwner
    Baudrate
    Address
End Enum
End Namespace
