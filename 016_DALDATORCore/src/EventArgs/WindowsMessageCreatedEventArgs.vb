' Gives handlers a Message in a cancelable event. The message is exposed read-only, and a handler
' can only signal refusal by setting the inherited Cancel.
Imports System.ComponentModel
Namespace EventArgs
    <Diagnostics.DebuggerNonUserCode()> _
    Public Class WindowsMessageCreatedEventArgs
        Inherits CancelEventArgs

        Private _Message As Message
        Public Sub New(ByVal vMessage As Message)
            _Message = vMessage
        End Sub

        Public ReadOnly Property Message() As Message
            Get
                Return _Message
            End Get
        End Property


    End Class
End Namespace
