Namespace Classes

  ''' <summary>
  ''' Defaults to "Wrong PORT". No other data is kept beyond the message.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExWrongPORTException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExWrongPORTException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New("Wrong PORT")
    End Sub

    'Returns a ExWrongPORTException instance.
    Public Sub New(ByVal vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
