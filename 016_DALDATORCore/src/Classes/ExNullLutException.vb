Namespace Classes

  ''' <summary>
  ''' ExThermoReaderLUTLoadException reuses this default message, so changing it changes both.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExNullLutException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExNullLutException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New("Lookup table not created or not initialized")
    End Sub

    'Returns a ExNullLutException instance.
    Public Sub New(vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
