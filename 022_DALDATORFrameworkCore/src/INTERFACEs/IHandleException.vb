' Declares one exception handler that receives sender and exception and returns a DialogResult.
Namespace INTERFACEs
Public Interface IHandleException
    Function HandleException(sender As Object, ex As System.Exception) As System.Windows.Forms.DialogResult
End Interface
End Namespace
