' Declares an empty interface with no members to implement.
Namespace INTERFACEs

    Public Interface ICollectionExEvent
    End Interface

End Namespace
