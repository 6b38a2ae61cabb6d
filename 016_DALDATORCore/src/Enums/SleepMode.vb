Namespace Enums
''' <summary>
''' How Basics.Sleep waits.
''' </summary>
Public Enum SleepMode
    ExactSleep
    MicrosoftSleep
    ParameterDisabled
End Enum
End Namespace
