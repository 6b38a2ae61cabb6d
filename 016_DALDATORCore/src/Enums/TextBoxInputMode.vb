Namespace Enums
''' <summary>
''' What an input text box accepts.
''' </summary>
Public Enum TextBoxInputMode
    All
    Txt
    Int
    Sng
    Float
    [Integer]
End Enum
End Namespace
