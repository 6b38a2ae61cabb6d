' Four rotation values, R0, R90, R180 and R270, numbered 0 to 3 in order.
Namespace Enums
Public Enum Param600DisplayRotation
    R0
    R90
    R180
    R270
End Enum
End Namespace
