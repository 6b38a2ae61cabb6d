' Reports a missing module by function name, so "Camera" gives "No Camera module found."
Namespace Classes

  Public Class ExBadIoModuleException : Inherits ExBadModuleException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal vFunctionName As String)
      MyBase.New(String.Format("No {0} module found.", vFunctionName))
    End Sub

#End Region

  End Class

End Namespace
