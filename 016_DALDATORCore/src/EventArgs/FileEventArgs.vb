' Basic event data holding a full file path. The Friend field lets code inside this assembly
' change the path after construction, while other code can only read it.
Imports DALDATOR.Core.Classes

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileEventArgs
    Inherits System.EventArgs

    Friend _fullFilename As String

    Public Sub New(ByVal fullFilename As String)
        _fullFilename = fullFilename
    End Sub
    Public ReadOnly Property FullFilename() As String
        Get
            Return _fullFilename
        End Get
    End Property
End Class
End Namespace
