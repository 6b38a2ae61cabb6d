' Dark blue menu label whose SetState override does nothing, so menu state refreshes leave it
' unchanged.
Imports System.Drawing
Imports System.Diagnostics

Namespace Classes

<DebuggerNonUserCode()> _
Public Class ToolMenuLabelRoiTitle : Inherits ToolMenuLabelBase

    Public Sub New(ByVal labelText As String)
        MyBase.New(labelText)
        ForeColor  = Color.DarkBlue
        PerformLanguageChanged()
    End Sub

    Public Overrides Sub SetState()

    End Sub

End Class

End Namespace
