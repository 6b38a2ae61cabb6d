Namespace Enums
''' <summary>
''' There are only two values. TDepS is 0, so an unset mode reads as TDepS.
''' </summary>
Public Enum LutCalMode
    '
    ' Zusammenfassung:
    '     t bei Druckänderung halten, p dann auslesen,
    '     p bei Temperaturänderung halten, T dann auslesen 
    '     (V2.8)
    TDepS = 0
    '
    ' Zusammenfassung:
    '     p bei Temperaturänderung halten, T dann auslesen,
    '     t bei Druckänderung halten, p dann auslesen. 
    '     (V2.8)
    SDepT = 1
End Enum
End Namespace
