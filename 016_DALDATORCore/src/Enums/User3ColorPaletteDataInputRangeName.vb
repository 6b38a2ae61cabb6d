Namespace Enums
''' <summary>
''' Input ranges of the user three-colour palette.
''' </summary>
Public Enum User3ColorPaletteDataInputRangeName
    Pyrometer
    TMB
    Threshold
    ThermalReference
    ThresholdRange
End Enum
End Namespace
