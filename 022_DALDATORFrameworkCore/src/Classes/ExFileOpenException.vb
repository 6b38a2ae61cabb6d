' Exception for a failed file open. Without a message, it reuses the default text of a new
' FileLoadException and keeps the underlying failure as the inner exception.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExFileOpenException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New((New FileLoadException).Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
