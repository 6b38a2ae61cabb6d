' Key names for switch contact, value range and color option entries, numbered 0 to 8.
Namespace Enums
Public Enum DigitalDisplayControlExKeys

    SwitchContact_Nr_Name

    SwitchContact_Nr_Color_A
    SwitchContact_Nr_Color_R
    SwitchContact_Nr_Color_G
    SwitchContact_Nr_Color_B

    SwitchContact_Nr_Threshold

    valueRange_Min
    valueRange_Max

    ActiveColorOption

End Enum
End Namespace
