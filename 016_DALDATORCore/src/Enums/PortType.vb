Namespace Enums
''' <summary>
''' Kind of a port.
''' </summary>
Public Enum PortType
    None = 0
End Enum
End Namespace
