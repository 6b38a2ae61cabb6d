' Declares an internal class with no members; the debugger displays it through ToString and
' property grids expand it.
Imports System.ComponentModel

Namespace Classes
    <DebuggerDisplay("{ToString}")>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Friend Class IMPACPORTCollectionClass
    End Class
End Namespace
