Namespace Enums
''' <summary>
''' Temperature unit of a pyrometer: the device parameter fh reads 0 for Celsius and 1 for Fahrenheit.
''' </summary>
Public Enum TempUnit
    C = 0
    F = 1
End Enum
End Namespace
