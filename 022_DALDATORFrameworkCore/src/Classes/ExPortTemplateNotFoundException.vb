' Exception for when no port template fits the given settings; the parameterless constructor
' supplies that text, and the other constructor accepts a custom message.
Imports System.Diagnostics

Namespace Classes

<DebuggerNonUserCode()> _
Public Class ExPortTemplateNotFoundException : Inherits System.Exception

    Public Sub New()
        Me.New("No suitable port template was found for the given settings")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class

End Namespace
