Namespace INTERFACEs

    ''' <summary>
    ''' Marks the suite's own exception classes (Ex…Exception).
    ''' </summary>
    Public Interface IException
    End Interface

End Namespace
