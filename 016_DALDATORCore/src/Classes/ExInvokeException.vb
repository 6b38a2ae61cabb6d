' Defines an exception that wraps the cause of a failed invoke; HandleException unwraps it to the
' innermost exception before deciding.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExInvokeException
        Inherits Exception
        Implements IException

        Public Sub New(reason As Exception)
            MyBase.New("Invoke failed.", reason)
        End Sub

    End Class

End Namespace
