' Value encodings None, String, Dec and Hex, implicitly numbered 0 to 3.
Namespace Enums
Public Enum CODING
    None
    [String]
    Dec
    Hex
End Enum
End Namespace
