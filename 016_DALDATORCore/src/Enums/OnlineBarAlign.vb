' Online bar alignment: Left is 0 and Right is 1.
Namespace Enums
Public Enum OnlineBarAlign
    Left
    Right
End Enum
End Namespace
