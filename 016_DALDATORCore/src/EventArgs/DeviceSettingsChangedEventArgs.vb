' Event data for a settings change: a device reference plus the setting that changed. The settings
' properties read live from the device, so they show the values at the moment a handler reads
' them, not a snapshot from when the event was raised.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
    Public Class DeviceSettingsChangedEventArgs
        Inherits System.EventArgs
        Implements IDeviceSettingsProperty

        Public Sub New(vDeviceImpl As IDevice, vChangedSetting As Enums.DeviceSettings)
            _vDeviceImpl = vDeviceImpl
            _vChangedSetting = vChangedSetting
        End Sub
        Private _vDeviceImpl As IDevice
        Private _vChangedSetting As Enums.DeviceSettings
        Public ReadOnly Property Address As String Implements IDeviceSettingsProperty.Address
            Get
                Return _vDeviceImpl.Address
            End Get
        End Property
        Public ReadOnly Property Baudrate As Integer Implements IDeviceSettingsProperty.Baudrate
            Get
                Return _vDeviceImpl.Baudrate
            End Get
        End Property
        Public ReadOnly Property Terminal As Obsolete.INTERFACEs.ITerminal Implements IDeviceSettingsProperty.Terminal
            Get
                Return _vDeviceImpl.Terminal
            End Get
        End Property
        Public ReadOnly Property DeviceImpl As IDevice
            Get
                Return _vDeviceImpl
            End Get
        End Property
        ''' <summary>
        ''' A DeviceSettings value; because the members are bits, one argument can name several
        ''' settings, e.g. 3 for baud rate and address.
        ''' </summary>
        Public ReadOnly Property ChangedSetting As Enums.DeviceSettings
            Get
                Return _vChangedSetting
            End Get
        End Property
    End Class
End Namespace
