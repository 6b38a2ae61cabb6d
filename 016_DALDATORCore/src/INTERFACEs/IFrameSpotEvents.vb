' Declares an empty interface that carries no members to implement.
Namespace INTERFACEs

    Public Interface IFrameSpotEvents
    End Interface

End Namespace
