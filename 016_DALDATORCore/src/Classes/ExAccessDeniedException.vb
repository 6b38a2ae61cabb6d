' Defines an access-denied exception, an UnauthorizedAccessException marked with IException, that
' carries a cause and uses either the shared AccessDenied text or the caller's message.
Imports DALDATOR.Core.INTERFACEs


Namespace Classes

    Public Class ExAccessDeniedException
        Inherits UnauthorizedAccessException
        Implements IException


        Sub New(ByVal reason As Exception)
            MyBase.New(Helper.Messages.AccessDenied, reason)
        End Sub

        Sub New(ByVal message As String, ByVal reason As Exception)
            MyBase.New(message, reason)
        End Sub

    End Class

End Namespace
