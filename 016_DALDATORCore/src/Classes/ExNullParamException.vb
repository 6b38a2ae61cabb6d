' A null-parameter error whose message comes from Helper.Strings or from a caller's template.
Namespace Classes

  <DebuggerNonUserCode> Public Class ExNullParamException : Inherits System.Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExNullParamException instance.
    Public Sub New()
      MyBase.New(Helper.Strings.NullParamString)
    End Sub

    'Returns a ExNullParamException instance.
    Public Sub New(ByVal vParamName As String)
      MyBase.New(Helper.Strings.NullParamStringBuilder(vParamName))
    End Sub

    'Returns a ExNullParamException instance.
    Public Sub New(ByVal vMessage As String, ByVal vParamName As String)
      ' Every x1 in the template is replaced, so "x1 is null" with "vBitmap" becomes "vBitmap is
      ' null". A template without x1 is kept as it is.
      MyBase.New(vMessage.Replace("x1", vParamName))
    End Sub

#End Region

  End Class

End Namespace
