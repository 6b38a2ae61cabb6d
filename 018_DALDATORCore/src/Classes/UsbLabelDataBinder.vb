' Adapts an IUSB device to the values a UsbLabel displays: Text, Image, ToolTip and Link. The
' abstract base stores the device and a TNotifyOwner key. By default it builds the image and
' tooltip from that key's errors, warnings and the device's indexed entry. Each subclass fixes the
' key in its constructor, overrides Text, and overrides Link, Image or ToolTip where needed. The
' base usb property returns Nothing for a disposed device, so the null checks in the overrides
' also cover disposal.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes
Namespace Classes
Public Class UsbLabelDataBinder_DeviceDesc
    Inherits UsbLabelDataBinder

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_DeviceDesc)

    End Sub
    Public Overrides ReadOnly Property Text() As String
        Get
            If usb Is Nothing Then Return Nothing
            Return usb.DeviceDesc
        End Get
    End Property

    ''' <summary>
    ''' Link is the HelpLink of the first DevconErrorCode among the device's notifications. The scan
    ''' runs on a copy, so changes to the live list do not break the loop. The result is Nothing
    ''' when the device or its errors are missing, or when no such notification exists.
    ''' </summary>
    Public Overrides ReadOnly Property Link() As String
        Get
            If usb Is Nothing Then
                Return Nothing
            ElseIf usb.Errors Is Nothing Then
                Return Nothing
            End If

            Dim collection As TNotifyCollection = usb.Notifies.Copy
            For Each i As IUserNotify In collection
                If TypeOf i Is Common.DeviceManager.Notify.USB.USB.DevconErrorCode Then
                    Dim deviceCon As Common.DeviceManager.Notify.USB.USB.DevconErrorCode = CType(i, Common.DeviceManager.Notify.USB.USB.DevconErrorCode)
                    Return deviceCon.HelpLink
                End If
            Next
            Return Nothing
        End Get
    End Property

End Class

Public Class UsbLabelDataBinder_DRIVER
    Inherits UsbLabelDataBinder

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_DRIVER)
    End Sub

    ''' <summary>
    ''' Unlike the base, passes only this key's errors and warnings, without the device's indexed
    ''' entry; ToolTip below does the same.
    ''' </summary>
    Public Overrides ReadOnly Property Image() As System.Drawing.Bitmap
        Get
            If usb Is Nothing Then Return Nothing
            Return Common.DeviceManager.Functions.DeviceManger.GetNotifyImageFrom(usb.Errors(TNotifyOwner.USB_DRIVER), _
                               usb.Warnings(TNotifyOwner.USB_DRIVER))
        End Get
    End Property
    Public Overrides ReadOnly Property ToolTip() As String

        Get
            If usb Is Nothing Then Return Nothing
            Return Common.DeviceManager.Functions.DeviceManger.GetNotifyMessageFrom(usb.Errors(TNotifyOwner.USB_DRIVER), _
                             usb.Warnings(TNotifyOwner.USB_DRIVER))

        End Get
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            ' Both parts fall back to their literals when no language is available, giving "PART
            ' /DRIVER". Otherwise each part is the translated text in upper case.
            Dim part As String = "PART" : Dim Hardware As String = "Driver"
            If Not usb Is Nothing AndAlso Not usb.DeviceManager Is Nothing AndAlso Not usb.DeviceManager.Language Is Nothing Then
                part = usb.DeviceManager.Language.Get(Core.Enums.TranslateDeviceManager.Part, part).ToUpper
                Hardware = usb.DeviceManager.Language.Get(Core.Enums.TranslateDeviceManager.Driver, Hardware).ToUpper
            End If
            Return String.Format("{0} /{1}", part, Hardware.ToUpper)
        End Get
    End Property

End Class
Public Class UsbLabelDataBinder_HARDWARE
    Inherits UsbLabelDataBinder

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_HARDWARE)
    End Sub

    Public Overrides ReadOnly Property Text() As String
        Get
            ' Same fallback pattern as the driver binder, but with a single word.
            Dim Hardware As String = "HARDWARE"
            If Not usb Is Nothing AndAlso Not usb.DeviceManager Is Nothing AndAlso Not usb.DeviceManager.Language Is Nothing Then
                Return usb.DeviceManager.Language.Get(Core.Enums.TranslateDeviceManager.Hardware, Hardware).ToUpper
            End If
            Return Hardware
        End Get
    End Property

End Class
Public Class UsbLabelDataBinder_hwProvider
    Inherits UsbLabelDataBinder


    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_hwProvider)
    End Sub

    Public Overrides ReadOnly Property Text() As String
        Get
            If usb Is Nothing Then Return Nothing
            Return usb.hwPovider
        End Get
    End Property

End Class
Public Class UsbLabelDataBinder_id
    Inherits UsbLabelDataBinder

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_ID)
    End Sub

    Public Overrides ReadOnly Property Text() As String
        Get
            If usb Is Nothing Then Return Nothing
            ' Requires a VID; PID and SNo are inserted as they are. For example, VID 1234, PID
            ' 5678 and SNo A1 give VID_1234+PID_5678+A1.
            If usb.VID Is Nothing Then Return Nothing

            Return String.Format("VID_{0}+PID_{1}+{2}", _
                                 usb.VID, _
                                 usb.PID, _
                                 usb.SNo)

        End Get
    End Property



End Class

''' <summary>
''' Shows one installed driver, chosen by driverIndex, from the device's file and registry arrays.
''' Text is "/" plus the file, and Link is the INF path from the registry entry. Either falls back
''' to the not-installed marker when its entry is missing.
''' </summary>
Public MustInherit Class UsbLabelDataBinder_inf
    Inherits UsbLabelDataBinder
    MustOverride ReadOnly Property driverIndex() As Integer
    Public Sub New(ByVal usb As IUSB, ByVal notifyItem As TNotifyOwner)
        MyBase.New(usb, notifyItem)

    End Sub

    Public Overrides ReadOnly Property Link() As String
        Get
            If usb Is Nothing Then Return Nothing
            If DriverRegistry Is Nothing Then
                Return Me.getMsgNotInstalled()
            End If
            Return DriverRegistry.infFilefullname
        End Get
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            If usb Is Nothing Then Return Nothing
            If driverFile Is Nothing Then Return getMsgNotInstalled()
            Return "/" & driverFile.ToString
        End Get
    End Property
    ''' <summary>
    ''' Precondition: usb must not be Nothing; Link and Text check this before using these lookups.
    ''' An index at or beyond the array length gives Nothing.
    ''' </summary>
    Public ReadOnly Property driverFile() As DriverFile
        Get
            If usb.InstalledDriverFileArray Is Nothing Then Return Nothing
            If driverIndex >= usb.InstalledDriverFileArray.Length Then Return Nothing
            Return usb.InstalledDriverFileArray(Me.driverIndex)
        End Get
    End Property
    Public ReadOnly Property DriverRegistry() As DriverRegistry
        Get
            If usb.InstalledDriverRegistryArray Is Nothing Then Return Nothing
            If driverIndex >= usb.InstalledDriverRegistryArray.Length Then Return Nothing
            Return usb.InstalledDriverRegistryArray(Me.driverIndex)
        End Get
    End Property

End Class

Public Class UsbLabelDataBinder_inf1
    Inherits UsbLabelDataBinder_inf

    Sub New(ByVal usb As IUSB)
        ' inf1 and inf2 share the USB_infx key, so they show the same image and tooltip and differ
        ' only in driverIndex, 0 or 1.
        MyBase.New(usb, TNotifyOwner.USB_infx)
    End Sub

    Public Overrides ReadOnly Property driverIndex() As Integer
        Get
            Return 0
        End Get
    End Property

End Class
Public Class UsbLabelDataBinder_inf2
    Inherits UsbLabelDataBinder_inf

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_infx)
    End Sub

    Public Overrides ReadOnly Property driverIndex() As Integer
        Get
            Return 1
        End Get
    End Property


End Class
Public Class UsbLabelDataBinder_param1
    Inherits UsbLabelDataBinder

    Sub New(ByVal usb As IUSB)
        MyBase.New(usb, TNotifyOwner.USB_Param1)
    End Sub

    ''' <summary>
    ''' Text is always Nothing, so a bound label shows only the base image for USB_Param1.
    ''' </summary>
    Public Overrides ReadOnly Property Text() As String
        Get
            Return Nothing
        End Get
    End Property


End Class
Public MustInherit Class UsbLabelDataBinder
    Implements DALDATOR.Core.INTERFACEs.IDisposableEx

    Private _usb As IUSB
    ''' <summary>
    ''' Taken from the device once, at construction, and cleared on Dispose.
    ''' </summary>
    Private WithEvents _deviceManager As IDeviceManager
    Private _notifyItem As TNotifyOwner
    Private _isDisposed As Boolean
    MustOverride ReadOnly Property Text() As String

    Sub New(ByVal usb As IUSB,
            ByVal notifyItem As TNotifyOwner)
        _usb = usb
        If Not _usb Is Nothing Then _deviceManager = usb.DeviceManager
        _notifyItem = notifyItem

    End Sub

    ReadOnly Property IsDisposed() As Boolean Implements IDisposableEx.IsDisposed
        Get
            Return _isDisposed
        End Get
    End Property

    ''' <summary>
    ''' With disposing True, drops the device and manager references and resets the key to Fazit.
    ''' The instance is marked disposed either way, and later calls change nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                ' Dispose managed resources.
                _usb = Nothing
                _notifyItem = TNotifyOwner.Fazit
                _deviceManager = Nothing
            End If

        End If
        _isDisposed = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose

        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    ReadOnly Property usb() As IUSB
        Get
            If Not _usb Is Nothing AndAlso _usb.IsDisposed Then Return Nothing
            Return _usb
        End Get
    End Property


    Overridable ReadOnly Property Link() As String
        Get
            Return Nothing
        End Get
    End Property

    Overridable ReadOnly Property Image() As System.Drawing.Bitmap
        Get
            If usb Is Nothing Then
                Return Nothing
            End If

            ' Combines this key's errors, warnings and the device's default indexed entry for the
            ' key into one image. ToolTip below builds its message from the same three values.
            Return Common.DeviceManager.Functions.DeviceManger.GetNotifyImageFrom(usb.Errors(_notifyItem), _
                            usb.Warnings(_notifyItem), _
                            usb(_notifyItem))
        End Get
    End Property
    Overridable ReadOnly Property ToolTip() As String
        Get
            If usb Is Nothing Then Return Nothing
            Return Common.DeviceManager.Functions.DeviceManger.GetNotifyMessageFrom(usb.Errors(_notifyItem), _
                             usb.Warnings(_notifyItem), _
                             usb(_notifyItem))
        End Get
    End Property

    ''' <summary>
    ''' Both collections are Nothing without a live device; otherwise they are the device's
    ''' collections for this binder's key.
    ''' </summary>
    Overridable ReadOnly Property Erros() As TNotifyCollection
        Get
            If usb Is Nothing Then Return Nothing
            Return usb.Errors(_notifyItem)
        End Get
    End Property
    Overridable ReadOnly Property Warnings() As TNotifyCollection
        Get
            If usb Is Nothing Then Return Nothing
            Return usb.Warnings(_notifyItem)
        End Get
    End Property

    ''' <summary>
    ''' With no language available, the result is "&lt;NOT INSTALLED&gt;". A translation is
    ''' upper-cased and wrapped in the same angle brackets.
    ''' </summary>
    Protected Function getMsgNotInstalled() As String
        Dim text As String = "NOT INSTALLED"
        If Not usb Is Nothing Then
            If Not usb.DeviceManager Is Nothing AndAlso Not usb.DeviceManager.Language Is Nothing Then
                text = usb.DeviceManager.Language.Get(Enums.TranslateDeviceManager.NotInstalled, text)

            End If
        End If
        text = text.ToUpper
        Return String.Format("<{0}>", text)

    End Function

End Class
End Namespace
