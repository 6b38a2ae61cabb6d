' A thermo-reader error. Given only a cause, it uses "No thermo file loaded"; otherwise it uses
' the caller's message, with or without an inner exception.
Namespace Classes

  Public Class ExThermoReaderEmptyException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Sub New(ByVal reason As System.Exception)
      MyBase.New("No thermo file loaded", reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region

  End Class

End Namespace
