Namespace INTERFACEs

    ''' <summary>
    ''' Error state a base class, form or user control reports.
    ''' </summary>
    Public Interface IBaseClassHelpers
        ReadOnly Property IsError() As Boolean
    End Interface

End Namespace
