Namespace Enums
''' <summary>
''' OFF is 0, the value an unset field holds.
''' </summary>
Public Enum ParamSp1OpMode
    OFF
    ABOVE
    UNDER
End Enum
End Namespace
