' Exception type that adds nothing beyond passing an optional message to Exception.
Imports Microsoft.VisualBasic
Imports System

Namespace Classes
Public Class ExPortBurstBadReadLengthException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal msg As String)
        MyBase.new(msg)

    End Sub


End Class
End Namespace
