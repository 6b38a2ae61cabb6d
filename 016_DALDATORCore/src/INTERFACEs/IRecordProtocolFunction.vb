' Declares an empty interface with no members for implementers.
Namespace INTERFACEs

    Public Interface IRecordProtocolFunction
    End Interface

End Namespace
