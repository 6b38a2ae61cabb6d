Namespace INTERFACEs

    ''' <summary>
    ''' Channels of a trend control.
    ''' </summary>
    Public Interface ITrendChannelCollection
        Inherits IOsiChannelCollection
    End Interface

End Namespace
