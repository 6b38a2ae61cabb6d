' Reports a form's new window state. ToString returns the enum member name, for example Maximized,
' which DebuggerDisplay shows.
Imports System.ComponentModel

Namespace EventArgs
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class WindowStateChangedEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' A public read-only field, assignable only in the constructor.
        ''' </summary>
        Public ReadOnly WindowState As FormWindowState

        Public Sub New(ByVal vWindowState As FormWindowState)
            WindowState = vWindowState
        End Sub
        Public Overrides Function ToString() As String
            Return WindowState.ToString()
        End Function

    End Class
End Namespace
