Namespace INTERFACEs

    ''' <summary>
    ''' Type a base form or user control was created for, and whether it is that type or a derived one.
    ''' </summary>
    Public Interface IBaseType
        ReadOnly Property BaseType() As Type
        ReadOnly Property IsInherited() As Boolean
        ReadOnly Property IsInstance() As Boolean
    End Interface

End Namespace
