' Distinct single-bit activity values; bit 0 is unused and None is zero.
Namespace Enums
Public Enum ACTIVITY
    None = 0

    Value = 1 << 1
    Min = 1 << 2
    Max = 1 << 3
    Reading = 1 << 4
    Writing = 1 << 5
End Enum
End Namespace
