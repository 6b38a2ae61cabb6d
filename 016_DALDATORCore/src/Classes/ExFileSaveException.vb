' Wraps the cause of a failed save as the inner exception, using "File save failed" unless the
' caller supplies another message.
Namespace Classes

  Public Class ExFileSaveException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal reason As System.Exception)
      MyBase.New("File save failed", reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region

  End Class

End Namespace
