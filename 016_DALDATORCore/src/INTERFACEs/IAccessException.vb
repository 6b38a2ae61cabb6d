Namespace INTERFACEs

    ''' <summary>
    ''' Control or table whose access can fail with an exception.
    ''' </summary>
    Public Interface IAccessException
    End Interface

End Namespace
