' Defines an exception that ExceptionEx.HandleException shows in an exclamation box rather than a
' critical one.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCodeAttribute()>
    Public Class ExExclamationException
        Inherits Exception
        Implements IException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
