' Declares DialogEx as an empty class that the debugger treats as non-user code.
Imports System.Windows.Forms

Namespace Classes


    <DebuggerNonUserCode()> _
    Public Class DialogEx

    End Class


End Namespace
