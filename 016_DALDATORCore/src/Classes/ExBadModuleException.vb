' A module error that passes the caller's message unchanged, and ExBadIoModuleException builds on
' it.
Namespace Classes

  Public Class ExBadModuleException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal vMessage As String)
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class


End Namespace
