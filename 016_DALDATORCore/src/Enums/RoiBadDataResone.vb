Namespace Enums
''' <summary>
''' Why a ROI value is not a temperature.
''' </summary>
Public Enum RoiBadDataResone
    None = 0
    OVER
    WAIT
    LOW
End Enum
End Namespace
