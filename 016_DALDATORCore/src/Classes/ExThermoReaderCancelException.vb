Namespace Classes

  ''' <summary>
  ''' Derives from ExCancelException, so handlers for that type also catch a cancelled thermo
  ''' reader.
  ''' </summary>
  Public Class ExThermoReaderCancelException : Inherits ExCancelException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExThermoReaderCancelException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New()
    End Sub

    'Returns a ExThermoReaderCancelException instance.
    Public Sub New(ByVal vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region


  End Class


End Namespace
