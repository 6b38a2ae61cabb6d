' An error with a fixed message built from its own type name: "This exception was created by
' 'ExTestException' !".
Namespace Classes

  <DebuggerNonUserCode> Public Class ExTestException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExTestException instance.
    <DebuggerNonUserCode>
    Public Sub New()
      MyBase.New("This exception was created by 'x1' !".Replace("x1", GetType(ExTestException).Name))
    End Sub

#End Region

  End Class

End Namespace
