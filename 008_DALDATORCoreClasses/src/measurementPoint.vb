' Pairs a value with its timestamp; ToString and the debugger display show only that timestamp's
' long time.
Imports System.Diagnostics

<DebuggerDisplay("{ToString}")> _
Public Structure measurementPoint
    Dim Value As Single
    Dim [Date] As Date

    Public Sub New(ByVal value As Single, ByVal [date] As Date)
        Me.Value = value
        Me.Date = [date]
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Date.ToLongTimeString
    End Function
End Structure
