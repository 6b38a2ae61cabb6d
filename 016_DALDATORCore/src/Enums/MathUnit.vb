' Units None, C, F and Percent, numbered 0 to 3.
Namespace Enums
Public Enum MathUnit

    None

    C
    F

    Percent
End Enum
End Namespace
