' Trend control that feeds a sample to a channel chosen by UShort index, with a UInteger refresh
' interval; the unsigned types rule out negative indexes and intervals.
Namespace INTERFACEs

    Public Interface ITrendControl
        Inherits IOsiControl

        Sub RefreshSample(ByVal channelIndex As UShort, _
                          ByVal sampleDate As Date, _
                          ByVal sampleValue As Single, _
                          ByVal refreshInterval As UInteger)

        Sub InvalidateTrends()

        ReadOnly Property TrendChannels As ITrendChannelCollection

        Default ReadOnly Property TrendChannel(ByVal index As UShort) As INTERFACEs.ITrendChannel

    End Interface

End Namespace
