' Declares an empty class with only a parameterless constructor.
Option Explicit On

Namespace INTERFACEs

  Public Class ISaveFileDialogEx


    Public Sub New()
    End Sub

  End Class

End Namespace
