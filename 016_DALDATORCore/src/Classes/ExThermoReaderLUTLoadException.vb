' Wraps a lookup-table load failure. Without a message it takes the default text of a new
' ExNullLutException, so both report the same wording.
Namespace Classes

  Public Class ExThermoReaderLUTLoadException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal reason As System.Exception)
      MyBase.New(New ExNullLutException().Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region
  End Class

End Namespace
