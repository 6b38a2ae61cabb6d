Namespace Enums
''' <summary>
''' Property of a switch contact that changed.
''' </summary>
Public Enum SwitchContactProperty
    Name
    Threshold
    Color
End Enum
End Namespace
