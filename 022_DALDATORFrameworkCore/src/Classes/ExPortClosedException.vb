' Exception whose parameterless constructor supplies a fixed closed-port message; the other
' constructor accepts any message.
Imports System.Diagnostics

Namespace Classes

<DebuggerNonUserCode()> _
Public Class ExPortClosedException : Inherits System.Exception

    Public Sub New()
        Me.New("Port is closed")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class

End Namespace
