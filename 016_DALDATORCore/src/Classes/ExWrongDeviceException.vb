Namespace Classes

  ''' <summary>
  ''' Carries the fixed text "Wrong Device" unless a message is given. It stores no extra data.
  ''' </summary>
  <DebuggerNonUserCode> Public Class ExWrongDeviceException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExWrongDeviceException instance.
    Public Sub New()
      'Call the original exception.
      MyBase.New("Wrong Device")
    End Sub

    'Returns a ExWrongDeviceException instance.
    Public Sub New(vMessage As String)
      'Call the original exception.
      MyBase.New(vMessage)
    End Sub

#End Region

  End Class

End Namespace
