' Declares a read-write Name and a read-only element-events flag.
Namespace INTERFACEs
    Public Interface IBaseUIProperty

#Region "Properties"

        Property Name() As String
        ReadOnly Property ElementsEventsEnabled() As Boolean

#End Region

    End Interface
End Namespace
