' Exception type that also implements INTERFACEs.IException, carrying either the caller's message
' or a shared default one.
Namespace Classes

  Public Class ExFileExtentionException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      ' The default message comes from Core.Helper.Messages.BadExtention.
      MyBase.New(Core.Helper.Messages.BadExtention)
    End Sub

    ''' <summary>
    ''' Lets a caller replace the shared default with a more specific message, passed unchanged to
    ''' System.Exception.
    ''' </summary>
    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
