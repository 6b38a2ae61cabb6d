' Two states with OFF as 0; ON needs brackets because On is a Visual Basic keyword.
Namespace Enums
Public Enum ParamSp1State
    OFF
    [ON]
End Enum
End Namespace
