' Kinds of value: None, Boolean, Integer, Enum and String, numbered 0 to 4.
Namespace Enums
Public Enum DataType
    None
    [Boolean]
    [Integer]
    [Enum]
    [String]
End Enum
End Namespace
