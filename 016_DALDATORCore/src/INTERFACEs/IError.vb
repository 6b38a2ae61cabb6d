Namespace INTERFACEs

    ''' <summary>
    ''' Last-error record of a class: its properties, functions and events, plus the stored error.
    ''' </summary>
    Public Interface IError
        Inherits IErrorProperty, IErrorFunction, IErrorEvents

        ReadOnly Property ErrorException() As Exception
        ReadOnly Property ErrorMessage() As String
        ReadOnly Property ErrorDateStamp() As Date

    End Interface

End Namespace
