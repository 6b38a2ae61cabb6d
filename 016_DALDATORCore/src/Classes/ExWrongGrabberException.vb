Namespace Classes

  ''' <summary>
  ''' Defaults to "Wrong Grabber". The string overload replaces that text entirely.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExWrongGrabberException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExWrongGrabberException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New("Wrong Grabber")
    End Sub

    'Returns a ExWrongGrabberException instance.
    Public Sub New(ByVal vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
