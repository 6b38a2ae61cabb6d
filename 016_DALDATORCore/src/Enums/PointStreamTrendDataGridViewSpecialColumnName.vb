' Grid column identifiers, implicitly numbered by declaration order from ChannelColor (0) to
' SET_HtL (17).
Namespace Enums
Public Enum PointStreamTrendDataGridViewSpecialColumnName
    ChannelColor
    ChannelVisible

    ChannelNumber

    ChannelName

    Comment

    ScalingFrom
    ScalingTo

    SampleNr
    tDelta
    SampleDate
    SampleValue
    Symbol
    Color
    CheckBox
    CommentText
    [Edit]
    SET_LtH
    SET_HtL
End Enum
End Namespace
