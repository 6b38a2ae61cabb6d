''' <summary>
''' Kinds of queued operations, with explicit values fixed from zero to four.
''' </summary>
Public Enum DoEventQueueType
    ReadParameterProperty = 0
    WriteParameterValue = 1
    ReadParameterPropertyUnmasked = 2
    PresentParameter = 3
    RunFunction = 4
End Enum
