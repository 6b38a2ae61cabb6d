' FTDI first info-label binder; it only forwards the usb object to its base.
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class FtdiLabelDataBinder_inf1
    Inherits UsbLabelDataBinder_inf1

    Public Sub New(ByVal usb As IUSB)
        MyBase.New(usb)
    End Sub

End Class
End Namespace
