' Defines a general error exception marked with IException that carries only the caller's message.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExErrorException
        Inherits Exception
        Implements IException
        Sub New(ByVal vMessage As String)
            MyBase.New(vMessage)
        End Sub
    End Class
End Namespace
