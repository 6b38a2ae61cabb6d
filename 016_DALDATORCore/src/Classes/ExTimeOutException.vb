Namespace Classes

  ''' <summary>
  ''' Derives from TimeoutException, so handlers for the framework type catch it too. Arguments pass
  ''' straight through.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExTimeOutException : Inherits TimeoutException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExTimeOutException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New()
    End Sub

    'Returns a ExTimeOutException instance.
    Public Sub New(ByVal vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

    'Returns a ExTimeOutException instance.
    Public Sub New(ByVal vMessage As String, ByVal vInnerException As Exception)
      'Call the original exception.
      MyBase.New(vMessage, vInnerException)
    End Sub

#End Region

  End Class

End Namespace
