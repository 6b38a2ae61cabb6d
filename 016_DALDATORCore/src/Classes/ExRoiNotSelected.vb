' A missing-selection error whose default text comes from Helper.Messages.RoiNotSelected, and a
' caller's message overrides it.
Namespace Classes

  Public Class ExRoiNotSelected : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New()
      MyBase.New(Core.Helper.Messages.RoiNotSelected)
    End Sub

    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

#End Region

  End Class

End Namespace
