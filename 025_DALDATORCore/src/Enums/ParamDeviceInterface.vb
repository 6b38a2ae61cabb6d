' The values are numbered from 1, so an unset value of 0 matches neither RS232 nor RS485.
Namespace Enums
Public Enum ParamDeviceInterface
    RS232 = 1
    RS485 = 2
End Enum
End Namespace
