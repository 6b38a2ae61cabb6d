' Three operating modes, plus UNKNOWN, which takes the last implicit value, 3.
Namespace Enums
Public Enum Param600OpMode
    SLOW
    STANDARD
    OVERDRIVE
    UNKNOWN
End Enum
End Namespace
