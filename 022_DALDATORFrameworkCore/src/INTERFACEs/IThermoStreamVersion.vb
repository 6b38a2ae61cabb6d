' Exposes the System.Version of a thermo stream as a single read-only property.
Namespace INTERFACEs

    Public Interface IThermoStreamVersion

        ReadOnly Property Version() As System.Version

    End Interface

End Namespace
