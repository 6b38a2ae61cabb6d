Namespace Classes

  ''' <summary>
  ''' A null-parameter error named DALDATORBaseForm, optionally followed by the container type.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExNullBaseFormException : Inherits ExNullParamException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExNullBaseFormException instance.
    Public Sub New()
      MyBase.New("DALDATORBaseForm")
    End Sub

    'Returns a ExNullBaseFormException instance.
    Public Sub New(ByVal vContainerType As Type)
      MyBase.New("DALDATORBaseForm for " & vContainerType.ToString)
    End Sub

#End Region

  End Class

End Namespace
