' Its default message states that the pyrometer is not in ratio temperature mode, and a caller's
' message replaces that text.
Namespace Classes

  <DebuggerNonUserCode> Public Class ExRatioModeRequiredException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExRatioModeRequiredException instance.
    Public Sub New()
      MyBase.New("Pyrometer operation mode is not set to ratio temperature mode")
    End Sub

    'Returns a ExRatioModeRequiredException instance.
    Public Sub New(vMessage As String)
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
