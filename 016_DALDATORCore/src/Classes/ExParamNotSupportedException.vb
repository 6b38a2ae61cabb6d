' An unsupported-parameter error with a fixed message, a message naming the parameter, or a caller
' template whose every x1 is replaced.
Namespace Classes

  <DebuggerNonUserCode> Public Class ExParamNotSupportedException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExParamNotSupportedException instance.
    Public Sub New()
      MyBase.New("Parameter not supported")
    End Sub

    'Returns a ExParamNotSupportedException instance.
    Public Sub New(ByVal vParamName As String)
      ' For example, "Mode" yields "Mode not supported".
      MyBase.New("x1 not supported".Replace("x1", vParamName))
    End Sub

    'Returns a ExParamNotSupportedException instance.
    Public Sub New(ByVal vMessage As String, ByVal vParamName As String)
      MyBase.New(vMessage.Replace("x1", vParamName))
    End Sub

#End Region

  End Class

End Namespace
