' Extends ExFileOpenException, and its one-argument constructor supplies the message of a new
' FileLoadException itself, matching the base class default.
Imports System.IO

Namespace Classes

  Public Class ExThermoReaderRoiFileOpenException : Inherits ExFileOpenException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal reason As System.Exception)
      MyBase.New(New FileLoadException().Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As System.Exception)
      MyBase.New(message, reason)
    End Sub

#End Region

  End Class

End Namespace
