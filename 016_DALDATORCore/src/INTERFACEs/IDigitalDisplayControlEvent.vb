' Declares an empty interface; implementing it requires no members at all.
Namespace INTERFACEs

    Public Interface IDigitalDisplayControlEvent
    End Interface

End Namespace
