' Derives from InvalidOperationException, so any catch for InvalidOperationException also catches
' it; the parameterless constructor supplies a fixed busy-port message.
Imports System.Diagnostics

Namespace Classes

<DebuggerNonUserCode()> _
Public Class ExPortWriteNotCompletedException : Inherits InvalidOperationException

    Public Sub New()
        Me.New("PORT writing/Reading busy oder Terminal writing not completed")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class

End Namespace
