Namespace Enums
''' <summary>
''' Name of a port.
''' </summary>
Public Enum PortName
    NONE = 0
End Enum
End Namespace
