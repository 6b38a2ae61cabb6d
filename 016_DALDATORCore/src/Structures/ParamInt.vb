' Pairs an integer value with a Range without checking that the value lies inside it; ToString
' feeds the debugger display.
Namespace Structures
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<Diagnostics.DebuggerNonUserCodeAttribute(), Diagnostics.DebuggerDisplay("{ToString}")> _
Public Structure ParamInt

    Public value As Integer
    Public Range As Range

    Public Sub New(ByVal value As Integer, ByVal vRange As Range)
        Me.value = value
        Me.Range = vRange
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("value={0}, Range={1}", Me.value, Me.Range.ToString)
    End Function

End Structure
End Namespace
