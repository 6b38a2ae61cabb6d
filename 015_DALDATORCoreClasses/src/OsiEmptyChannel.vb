' Defines a channel with no behaviour beyond its base class, shown in lists and text output by a
' fixed placeholder from ToString.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Imports DALDATOR.Core.Structures
Imports System.Windows.Forms
Imports DALDATOR.Core.EventArgs

Friend Class OsiEmptyChannel : Inherits OsiChannel

  Public Sub New()
    MyBase.New()
  End Sub

  Public Overrides Function ToString() As String
    Return "<EmptyChannel>"
  End Function

End Class
