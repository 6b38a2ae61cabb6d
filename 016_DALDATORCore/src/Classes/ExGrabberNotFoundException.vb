' Exception type that also implements INTERFACEs.IException, raised with either the caller's
' message or a shared default text.
Namespace Classes

  Public Class ExGrabberNotFoundException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      ' The default message comes from Core.Helper.Messages.GrabberNotFound.
      MyBase.New(Core.Helper.Messages.GrabberNotFound)
    End Sub

    ''' <summary>
    ''' Keeps the caller's text as Message unchanged, so it is used in place of the shared default.
    ''' </summary>
    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
