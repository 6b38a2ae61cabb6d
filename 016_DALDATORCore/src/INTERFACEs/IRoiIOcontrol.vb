' Declares an empty interface; implementing it adds no members.
Namespace INTERFACEs

    Public Interface IRoiIOcontrol
    End Interface

End Namespace
