' Two exception types that wrap a caught exception under a fixed message, or for the console type
' take a plain message, and mark it through IException.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Exception DALDATOR pour InvokeException
''' </summary>

<System.Diagnostics.DebuggerNonUserCode()> _
Public Class ExInvokeException
    Inherits Exception
    Implements IException

    Public Sub New(reason As Exception)
        MyBase.New("Invoke failed.", reason)
    End Sub
End Class

''' <summary>
''' Exception DALDATOR pour Console
''' </summary>

<System.Diagnostics.DebuggerNonUserCode()> _
Public Class ExConsoleException
    Inherits Exception
    Implements IException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(innerException As Exception)
        ' SetClassName passes every caught error to Basics.HandleException through this
        ' constructor, keeping the original as inner exception.
        MyBase.New("Console message. See innerException for more information.", innerException)
    End Sub
End Class

End Namespace
