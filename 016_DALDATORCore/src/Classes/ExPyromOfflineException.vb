Namespace Classes

  ''' <summary>
  ''' The default text comes from Helper.Strings.PyromOfflineString. The protocol overload builds
  ''' its text from the given protocol.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExPyromOfflineException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExPyromOfflineException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New(Helper.Strings.PyromOfflineString)
    End Sub

    'Returns a ExPyromOfflineException instance.
    Public Sub New(ByVal vProtocol As Obsolete.INTERFACEs.IProtocol)
      'Call the original exception.
      MyBase.New(Helper.Strings.PyromOfflineStringBuilder(vProtocol))
    End Sub

    'Returns a ExPyromOfflineException instance.
    Public Sub New(ByVal vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
