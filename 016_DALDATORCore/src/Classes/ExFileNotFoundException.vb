' A missing-file error whose default message is taken from a new System.IO.FileNotFoundException,
' so it matches the framework's own wording.
Imports System.IO

Namespace Classes

  Public Class ExFileNotFoundException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      MyBase.New(New FileNotFoundException().Message)
    End Sub

    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
