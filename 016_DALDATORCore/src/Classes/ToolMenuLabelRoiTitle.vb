' Menu label drawn in dark blue that calls PerformLanguageChanged once built; its SetState
' override does nothing.
Namespace Classes
<DebuggerNonUserCode()> _
Public Class ToolMenuLabelRoiTitle
    Inherits ToolMenuLabelBase

    Public Sub New(labelText As String)
        MyBase.New(labelText)
        Me.ForeColor = System.Drawing.Color.DarkBlue
        PerformLanguageChanged()
    End Sub

    Public Overrides Sub SetState()

    End Sub
End Class
End Namespace
