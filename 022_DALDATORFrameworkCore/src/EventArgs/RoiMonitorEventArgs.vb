' Hands a monitor form to handlers in a cancelable event. DebuggerDisplay calls ToString, which
' this class does not override, so the debugger shows the type name.
Imports DALDATOR.Framework.Core.Enums
Imports System.ComponentModel


Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    <Diagnostics.DebuggerDisplay("{ToString}")> _
    Public Class RoiMonitorEventArgs
        Inherits CancelEventArgs
        Private _vMonitor As Form

        Public Sub New(ByVal vMonitor As Form)
            _vMonitor = vMonitor
        End Sub
        Public ReadOnly Property Monitor() As Form
            Get
                Return _vMonitor
            End Get
        End Property

    End Class
End Namespace
