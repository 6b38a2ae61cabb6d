' Exception for refused access. It derives from UnauthorizedAccessException, so handlers for that
' type also catch it, and by default it uses the shared AccessDenied text.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper


Namespace Classes

Public Class ExAccessDeniedException : Inherits UnauthorizedAccessException : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New(DALDATOR.Framework.Core.Helper.Messages.AccessDenied, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
