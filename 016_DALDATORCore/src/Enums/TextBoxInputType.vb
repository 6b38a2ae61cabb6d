Namespace Enums
''' <summary>
''' Number type a numeric input text box accepts.
''' </summary>
Public Enum TextBoxInputType
    Dbl
    Int
End Enum
End Namespace
