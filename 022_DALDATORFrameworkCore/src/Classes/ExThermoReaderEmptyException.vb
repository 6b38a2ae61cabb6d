' Exception whose constructors accept a message, or a cause paired with the fixed text "No thermo
' file loaded", or a message and a cause together.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExThermoReaderEmptyException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Sub New(ByVal reason As Exception)
        MyBase.New("No thermo file loaded", reason)
    End Sub

    Sub New(ByVal message As String, ByVal reason As Exception)
        MyBase.New(message, reason)
    End Sub

End Class
End Namespace
