' Wraps the cause of an aborted discovery. The one-argument form takes its text from
' Helper.Messages.DiscoverAbort, and the other form uses the caller's message.
Namespace Classes

  Public Class ExDiscoverInterruptedException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal reason As System.Exception)
      MyBase.New(Core.Helper.Messages.DiscoverAbort, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region

  End Class

End Namespace
