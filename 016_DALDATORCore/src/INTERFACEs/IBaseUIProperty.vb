' Adds a read-write Name and a read-only ElementsEventsEnabled flag to UI objects.
Namespace INTERFACEs
    Public Interface IBaseUIProperty


#Region "Name"

        Property Name() As String

#End Region

#Region "ElementsEventsEnabled"

        ReadOnly Property ElementsEventsEnabled() As Boolean

#End Region


    End Interface

End Namespace
