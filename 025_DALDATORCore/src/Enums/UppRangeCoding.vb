' Four range codings numbered 0 to 3, with None first so the default means no coding.
Namespace Enums
Public Enum UppRangeCoding
    None
    DecRange
    HexRange
    DecRange_ReplaceA2Null
End Enum
End Namespace
