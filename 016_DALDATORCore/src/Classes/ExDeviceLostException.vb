' Wraps the underlying failure as the inner exception, under the fixed message "Device lost".
Namespace Classes

  Public Class ExDeviceLostException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal vInnerException As System.Exception)
      MyBase.New("Device lost", vInnerException)
    End Sub

#End Region

  End Class

End Namespace
