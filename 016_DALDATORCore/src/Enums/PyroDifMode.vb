Namespace Enums
''' <summary>
''' Mode of a pyrometer's difference parameter.
''' </summary>
Public Enum PyroDifMode
    None = 0
End Enum
End Namespace
