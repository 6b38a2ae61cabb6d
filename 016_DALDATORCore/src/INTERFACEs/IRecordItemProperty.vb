' Declares an empty interface, so implementing it requires no members.
Namespace INTERFACEs

    Public Interface IRecordItemProperty
    End Interface

End Namespace
