' Subtype of ExCancelException. Its empty constructor implicitly calls the base parameterless
' constructor.
Namespace Classes

Public Class ExThermoReaderCancelException : Inherits ExCancelException : Implements INTERFACEs.IException

    Sub New()
    End Sub
    Sub New(vMessage As String)
        MyBase.New(vMessage)
    End Sub


End Class
End Namespace
