' Specialization of ExFileOpenException, so callers can catch this open failure on its own or
' through the base type. Its default message is again the FileLoadException text.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes

Public Class ExThermoReaderRoiFileOpenException : Inherits ExFileOpenException : Implements INTERFACEs.IException

    Sub New(ByVal reason As Exception)
        MyBase.New((New FileLoadException).Message, reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
