' Trend control built on IOsiControl that holds a trend channel collection indexed by UShort and
' accepts samples addressed to a single channel.
Namespace INTERFACEs

    Public Interface ITrendControl : Inherits IOsiControl

        Sub RefreshSample(ByVal channelIndex As UShort, ByVal sampleDate As Date, ByVal sampleValue As Single, ByVal refreshInterval As UInteger)
        Sub InvalidateTrends()
        ReadOnly Property TrendChannels() As ITrendChannelCollection
        Default ReadOnly Property TrendChannel(ByVal index As UShort) As ITrendChannel

    End Interface

End Namespace
