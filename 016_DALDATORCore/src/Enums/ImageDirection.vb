' Image direction choices: None is 0, Vertical 1 and Horizontal 2.
Namespace Enums
Public Enum ImageDirection
    None
    Vertical
    Horizontal
End Enum
End Namespace
