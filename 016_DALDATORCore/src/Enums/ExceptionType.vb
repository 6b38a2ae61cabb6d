' Bit flags for an empty LUT, bitmap and mask; All sums them to 14.
Namespace Enums
''' <summary>
''' ExEx
''' </summary>
''' <remarks></remarks>
Public Enum ExceptionType
    None = 1

    EmptyLUT = 1 << 1

    EmptyBmp = 1 << 2
    EmptyMask = 1 << 3

    All = EmptyLUT + EmptyBmp + EmptyMask

End Enum

End Namespace
