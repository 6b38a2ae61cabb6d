' Empty dialog class, marked DebuggerNonUserCode so the debugger steps over it.
Imports System.Diagnostics
Imports System.Windows.Forms

Namespace Classes

<DebuggerNonUserCode> _
Public Class DialogEx


End Class

End Namespace
