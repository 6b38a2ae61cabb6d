' Gives a stream part a Version, which every binary writer must supply.
Namespace INTERFACEs

    Public Interface IThermoStreamVersion


        ReadOnly Property Version() As Version

    End Interface

End Namespace
