Namespace INTERFACEs

    ''' <summary>
    ''' Channels of a trend control.
    ''' </summary>
    Public Interface ITrendChannelCollection
    End Interface

End Namespace
