' Reports an attempt to open a file: the full file name and whether it succeeded. Both are
' read-only from outside, though their Friend fields stay writable inside this assembly.
Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileOpenEventArgs
    Inherits System.EventArgs

    Friend _fullFilename As String
    Friend _succeeded As Boolean

    Public Sub New(ByVal fullFilename As String, ByVal succeeded As Boolean)
        _fullFilename = fullFilename
        _succeeded = succeeded
    End Sub
    Public ReadOnly Property FullFilename() As String
        Get
            Return _fullFilename
        End Get
    End Property
    Public ReadOnly Property Succeeded() As Boolean
        Get
            Return _succeeded
        End Get
    End Property
End Class
End Namespace
