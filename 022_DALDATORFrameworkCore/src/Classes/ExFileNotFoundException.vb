' Exception for a missing file. Its parameterless constructor reuses the default message of a new
' FileNotFoundException instead of a fixed string.
Imports System.IO
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Helper

Namespace Classes
Public Class ExFileNotFoundException : Inherits Exception : Implements INTERFACEs.IException

    Sub New()
        MyBase.New((New FileNotFoundException).Message)
    End Sub

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
