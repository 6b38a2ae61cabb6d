' Produces the FTDI latency-timer label text from the port settings in the device's registries. It
' keeps a typed reference to the usb object from construction until Dispose.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Namespace Classes
Public Class FtdiLabelDataBinder_param1
    Inherits UsbLabelDataBinder


    Public Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_Param1)
        ' DirectCast throws InvalidCastException when usb is not an FtdiUsb, so this binder only
        ' suits FTDI devices.
        _ftdiUsb = DirectCast(usb, FtdiUsb)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' Clearing the reference after base disposal makes Text return Nothing from then on.
        _ftdiUsb = Nothing
    End Sub

    Public Overrides ReadOnly Property Image() As System.Drawing.Bitmap
        Get
            Return MyBase.Image
        End Get
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            ' Nothing means there is nothing to show yet: no device, no registries, or no
            ' port-settings object.
            If _ftdiUsb Is Nothing OrElse _
                _ftdiUsb.Registries Is Nothing OrElse _
                _ftdiUsb.FtdiRegistries.RegPortSettings Is Nothing Then
                Return Nothing
            End If
            If Not _ftdiUsb.FtdiRegistries.RegPortSettings.HKeyExists Then
                Return "<NOT INSTALLED>"
            End If
            ' Example: a stored LatencyTimer of 16 gives "Latency timer = 16ms", with the raw
            ' string inserted unchanged.
            Return String.Format("Latency timer = {0}ms", _ftdiUsb.FtdiRegistries.RegPortSettings.LatencyTimer)
        End Get
    End Property


#Region " Privates "

    Private _ftdiUsb As FtdiUsb

#End Region

End Class
End Namespace
