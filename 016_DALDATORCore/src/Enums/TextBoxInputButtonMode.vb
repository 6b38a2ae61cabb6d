Namespace Enums
''' <summary>
''' When the accept/cancel buttons of an input text box are shown or enabled.
''' </summary>
Public Enum TextBoxInputButtonMode
    EnableByDifferentInput
    ShowByDifferentInput
    ShowAlways
    Programmable
End Enum
End Namespace
