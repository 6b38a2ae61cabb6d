' Carries a form's new window state. ToString returns the enum name, such as Maximized, which the
' debugger display also shows.
Imports System.Windows.Forms

Namespace EventArgs
<Diagnostics.DebuggerDisplay("{ToString}"), Diagnostics.DebuggerNonUserCode()> _
Public Class WindowStateChangedEventArgs
    Inherits System.EventArgs

    Public ReadOnly WindowState As FormWindowState

    Public Sub New(vWindowState As FormWindowState)
        Me.WindowState = vWindowState
    End Sub

    Public Overrides Function ToString() As String
        Return WindowState.ToString()
    End Function

End Class
End Namespace
