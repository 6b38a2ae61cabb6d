Namespace Enums
''' <summary>
''' Bit values from 1 to 512 plus None = 0, so several parameters combine with Or. For example, Unit
''' Or Index is 257.
''' </summary>
Public Enum LutCriticalParam
    '
    ' Zusammenfassung:
    '     None (V2.23)
    None = 0
    '
    ' Zusammenfassung:
    '     Unit (V2.27)
    Unit = 1
    '
    ' Zusammenfassung:
    '     SpotBrightness (V2.27)
    SpotBrightness = 2
    '
    ' Zusammenfassung:
    '     SpotTemperature (V2.32)
    SpotTemperature = 4
    '
    ' Zusammenfassung:
    '     SetEmissivityXFnc (V2.32)
    SetEmissivityXFnc = 8
    '
    ' Zusammenfassung:
    '     ChipBrightness (V3.0)
    ChipBrightness = 16
    '
    ' Zusammenfassung:
    '     Items (V3.0)
    Items = 32
    '
    ' Zusammenfassung:
    '     Item (V3.0)
    Item = 64
    '
    ' Zusammenfassung:
    '     Calibration (V3.0)
    Calibration = 128
    '
    ' Zusammenfassung:
    '     Index (V2.27)
    Index = 256
    '
    ' Zusammenfassung:
    '     STpoint
    STpoint = 512
End Enum
End Namespace
