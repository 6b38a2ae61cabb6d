' Exception that carries only a caller-supplied message and is marked DebuggerNonUserCode.
Namespace Classes

<DebuggerNonUserCode()> _
Public Class ExExclamationException : Inherits Exception : Implements INTERFACEs.IException

    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class
End Namespace
