' Declares an empty interface that has no members to implement.
Namespace INTERFACEs

    Public Interface IRecordItemFunction
    End Interface

End Namespace
