' Read-only flag telling whether a tool is supported.
Namespace INTERFACEs

    Public Interface IToolSupportedProperty
        ReadOnly Property Supported() As Boolean
    End Interface

End Namespace
