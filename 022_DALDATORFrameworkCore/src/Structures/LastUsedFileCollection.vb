' A list of strings whose text form, also shown by the debugger, gives only the item count.
Imports System.Collections.Generic

Namespace Structures
<System.Diagnostics.DebuggerNonUserCode()> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class LastUsedFileCollection : Inherits List(Of String)
    Public Overrides Function ToString() As String
        Return String.Format("Count={0}", Count)
    End Function
End Class
End Namespace
