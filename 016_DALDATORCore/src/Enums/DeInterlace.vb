' Deinterlacing choices, implicitly numbered from 0 (Off) to 7 (First).
Namespace Enums
Public Enum DeInterlace
    Off
    Even
    Odd
    UseEven
    UseOdd
    SimpleField
    BlendingField
    First
End Enum
End Namespace
