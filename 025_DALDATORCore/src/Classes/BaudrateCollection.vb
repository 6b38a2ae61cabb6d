' A list of integer baud rates whose debugger display shows only the element count.
Imports System.Collections.Generic
Imports System.Diagnostics

Namespace Classes
<DebuggerDisplay("{ToString}")> _
Public Class BaudrateCollection
    Inherits List(Of Integer)

    Public Overrides Function ToString() As String
        Return String.Format("Count={0}", Count)
    End Function

End Class
End Namespace
