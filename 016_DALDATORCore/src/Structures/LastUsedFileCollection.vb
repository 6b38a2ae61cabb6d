' A list of strings that adds only a debugger summary of its item count to List behaviour.
Imports System.Runtime.CompilerServices
Imports System.Diagnostics
Imports System.Collections.Generic

Namespace Structures
    <DebuggerNonUserCode()> _
    <DebuggerDisplay("{ToString}")> _
    Public Class LastUsedFileCollection
        Inherits List(Of String)

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' The DebuggerDisplay attribute calls this, so a list of three entries shows as Count=3.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"Count={Count}"
        End Function

    End Class
End Namespace
