Namespace Classes

  ''' <summary>
  ''' Both constructors build the same message from the event name. The second also keeps the cause
  ''' as InnerException.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExOnEventException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExOnEventException instance.
    Public Sub New(ByVal vEventName As String)
      'Call the original exception.
      MyBase.New(String.Format("Program called '{0}', which causes an error. Code must be interrupted.", vEventName))
    End Sub

    'Returns a ExOnEventException instance.
    Public Sub New(ByVal vEventName As String, ByVal vInnerException As Exception)
      'Call the original exception.
      MyBase.New(String.Format("Program called '{0}', which causes an error. Code must be interrupted.", vEventName), vInnerException)
    End Sub
#End Region

  End Class

End Namespace
