' Read-only enabled state, which IThermoReaderTool also requires.
Namespace INTERFACEs

    Public Interface IToolEnabledProperty
        ReadOnly Property Enabled() As Boolean
    End Interface
End Namespace
