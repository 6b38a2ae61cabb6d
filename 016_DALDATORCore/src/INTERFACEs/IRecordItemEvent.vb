' Declares an empty interface; an implementer adds nothing for it.
Namespace INTERFACEs

    Public Interface IRecordItemEvent
    End Interface

End Namespace
