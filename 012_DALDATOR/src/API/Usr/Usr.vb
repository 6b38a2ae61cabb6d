Namespace API.Usr
  ''' <summary>
  ''' Booleans as the native driver keeps them: 1 for True, 0 for False.
  ''' </summary>
  Public Module Usr

    Public Function b2n(value As Boolean) As Int64
      Return If(value, 1, 0)
    End Function

    Public Function n2b(value As Integer) As Boolean
      Return value <> 0
    End Function

  End Module
End Namespace
