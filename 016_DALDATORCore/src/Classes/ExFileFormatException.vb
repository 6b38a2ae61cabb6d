' Exception type implementing INTERFACEs.IException, whose message is either supplied by the
' caller or the shared default.
Namespace Classes

  Public Class ExFileFormatException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      ' The default message comes from Core.Helper.Messages.BadFormat.
      MyBase.New(Core.Helper.Messages.BadFormat)
    End Sub

    ''' <summary>
    ''' The message is handed straight to System.Exception, which exposes it through Message.
    ''' </summary>
    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
