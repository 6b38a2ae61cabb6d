' FTDI second info-label binder; it only forwards the usb object to its base.
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class FtdiLabelDataBinder_inf2
    Inherits UsbLabelDataBinder_inf2

    Public Sub New(ByVal usb As IUSB)
        MyBase.New(usb)
    End Sub

End Class
End Namespace
