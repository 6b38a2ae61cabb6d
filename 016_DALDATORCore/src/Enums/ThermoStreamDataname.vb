Namespace Enums
''' <summary>
''' Data a thermo loader parses.
''' </summary>
Public Enum ThermoStreamDataname
    None = 0
End Enum
End Namespace
