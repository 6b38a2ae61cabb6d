' Declares a single read-write Boolean Enabled property.
Namespace INTERFACEs
    Public Interface IDataGridViewCellEnabled

        Property Enabled() As Boolean

    End Interface

End Namespace
