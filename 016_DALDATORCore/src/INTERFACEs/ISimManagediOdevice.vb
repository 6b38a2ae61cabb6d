' Declares an empty interface that carries no members at all.
Namespace INTERFACEs

    Public Interface ISimManagediOdevice
    End Interface

End Namespace
