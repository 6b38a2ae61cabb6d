' Defines a single hook for reporting an exception that returns a dialog result.
Namespace INTERFACEs
Public Interface IHandleException
    ''' <summary>
    ''' Returning a DialogResult lets the caller branch on the choice made while the exception was
    ''' shown.
    ''' </summary>
    Function HandleException(ByVal sender As Object, ByVal ex As Exception) As System.Windows.Forms.DialogResult
End Interface
End Namespace
