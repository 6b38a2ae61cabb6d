' LUT load sources None, FromFile and FromABCD, numbered 0 to 2.
Namespace Enums
Public Enum LutLoadMode
    None
    FromFile
    FromABCD
End Enum
End Namespace
