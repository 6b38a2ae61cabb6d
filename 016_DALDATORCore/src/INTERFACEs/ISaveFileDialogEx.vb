' Declares an empty class in the INTERFACEs namespace with no members.
Imports System.Windows.Forms

Namespace INTERFACEs
Public Class ISaveFileDialogEx

#Region " Shell "

#End Region ' Shell

End Class
End Namespace
