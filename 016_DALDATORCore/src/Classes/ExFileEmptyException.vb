' Exception type implementing INTERFACEs.IException, created either with a message from the caller
' or with a shared default.
Namespace Classes

  Public Class ExFileEmptyException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      ' The default message comes from Core.Helper.Messages.FileEmpty.
      MyBase.New(Core.Helper.Messages.FileEmpty)
    End Sub

    ''' <summary>
    ''' The given text becomes Message as it is, with no check for Nothing or empty.
    ''' </summary>
    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
