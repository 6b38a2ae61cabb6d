Namespace Enums
Public Enum OsiSamplingMode

    ''' <summary>
    ''' TTSENDMEASURE
    ''' </summary>
    ''' <remarks></remarks>
    SetSample

    ''' <summary>
    ''' SpreadSample is 1. The four modes take 0 to 3 by position.
    ''' </summary>
    SpreadSample

    ''' <summary>
    ''' TTSENDMEASUREEX
    ''' </summary>
    ''' <remarks></remarks>
    SetSamples

    SpreadSamples
    SingleSamples
    SingleSamplesComplete
    SpreadSamplesComplete
    Fix
    Spread

End Enum
End Namespace
