' A file-open error that keeps the cause as the inner exception. Without a message it reuses the
' text of a new FileLoadException.
Imports System.IO

Namespace Classes

  Public Class ExFileOpenException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal reason As System.Exception)
      MyBase.New(New FileLoadException().Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region



  End Class

End Namespace
