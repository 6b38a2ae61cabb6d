' Event data for the end of printing that keeps only the file manager. Each member reads from or
' calls into that manager at the moment it is used, so values reflect the manager's current state.
' A manager of Nothing makes every member throw.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class FilePrintEndEventArgs
    Inherits System.EventArgs

    Friend _Filemanager As IFileManager

    Public Sub New(ByVal filemanager As IFileManager)
        _Filemanager = filemanager
    End Sub

    Public Sub ReleasePrintImageArray()
        _Filemanager.ReleasePrintImageArray()
    End Sub
    Public ReadOnly Property PrintImageArray() As System.Drawing.Bitmap()
        Get
            Return _Filemanager.PrintImageArray
        End Get
    End Property
    Public ReadOnly Property PrintJobAvialable() As Boolean
        Get
            Return _Filemanager.PrintJobAvialable
        End Get
    End Property
End Class
End Namespace
