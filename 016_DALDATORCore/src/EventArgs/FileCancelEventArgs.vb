' Carries the full path of a file for an action that can be vetoed. A handler sets the inherited
' Cancel, which FileManagerData.OnAddingFileToLastUsedFiles turns into its return value.
Imports DALDATOR.Core.Classes

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FileCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs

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
