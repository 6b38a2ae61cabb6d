' Five modes numbered 0 to 4, with OFF first, so a default-initialised value reads as OFF.
Namespace Enums
Public Enum ParamSp1OpMode
    OFF
    ABOVE
    UNDER
    D2_or_Sp1_Temperatur
    Sp1_Object_Digital_Output
End Enum
End Namespace
