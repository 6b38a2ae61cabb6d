' Wraps a binding failure, naming the type by its short Name without namespace and keeping the
' cause as the inner exception.
Namespace Classes

  Public Class ExPointStreamReaderBindingException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal type As Type, ByVal innerException As Exception)
      MyBase.New(String.Format("Binding with {0} failed. See innerException for more information.", type.Name), innerException)
    End Sub

#End Region

  End Class

End Namespace
