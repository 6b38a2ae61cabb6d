' Exception for a failed file save. By default it uses a fixed English message and keeps the
' cause.
Namespace Classes

Public Class ExFileSaveException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New("File save failed", reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
