' Wraps the failure that kept a device from opening as the inner exception, with a fixed message.
Namespace Classes

  Public Class ExDeviceOpenException : Inherits Exception : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    Sub New(ByVal vInnerException As System.Exception)
      MyBase.New("Device can not be opend", vInnerException)
    End Sub

#End Region

  End Class

End Namespace
