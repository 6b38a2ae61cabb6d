' Defines an exception marked with IException that ExceptionEx.HandleException writes to the
' console instead of showing in a box. Wrapping a cause gives a fixed pointer message.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    <DebuggerNonUserCode()>
    Public Class ExConsoleException
        Inherits Exception
        Implements IException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(innerException As Exception)
            MyBase.New("Console message. See innerException for more information.", innerException)
        End Sub
    End Class
End Namespace
