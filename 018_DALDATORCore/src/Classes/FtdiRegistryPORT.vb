' Wraps a registry key of an FTDI serial port and exposes its FriendlyName value; the
' parameterless constructor gives an empty key path.
Imports DALDATOR.Core.Common.DeviceManager
Namespace Classes
Public Class FtdiRegistryPORT
    Inherits UsbRegistry

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Sub New(ByVal hkey As String)
        MyBase.New(hkey)
    End Sub

#Region " Public's "

    ReadOnly Property FriendlyName() As String
        Get
            Return getValue("FriendlyName")
        End Get
    End Property

#End Region

End Class
End Namespace
