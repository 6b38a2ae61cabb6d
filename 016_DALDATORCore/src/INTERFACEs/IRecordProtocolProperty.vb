' Declares an empty interface that requires no members to implement.
Namespace INTERFACEs

    Public Interface IRecordProtocolProperty
    End Interface

End Namespace
