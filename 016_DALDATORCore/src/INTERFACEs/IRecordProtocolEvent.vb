' Declares an empty interface; it carries no members at all.
Namespace INTERFACEs

    Public Interface IRecordProtocolEvent
    End Interface

End Namespace
