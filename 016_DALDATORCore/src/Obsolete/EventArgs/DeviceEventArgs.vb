' Defines two event argument types that hand handlers a device together with its communication
' settings. Neither type copies Address, Baudrate or Terminal: each property reads the wrapped
' device at the moment it is called. Handlers therefore see the device's current values, not the
' values it had when the event was raised. The settings-changed variant also says which setting
' changed, and that value, unlike the others, is fixed when the arguments are built.
Namespace Obsolete.EventArgs


    Public Class DeviceEventArgs
        Inherits System.EventArgs
        Implements INTERFACEs.IDeviceSettingsProperty


        ''' <summary>
        ''' The wrapped device. The constructor does not check it, and every forwarding property
        ''' dereferences it, so it must not be Nothing when those properties are read.
        ''' </summary>
        Private _vDeviceImpl As INTERFACEs.IDevice

        Sub New(ByVal vDeviceImpl As INTERFACEs.IDevice)
            _vDeviceImpl = vDeviceImpl
        End Sub

        ''' <summary>
        ''' gets Device Address
        ''' </summary>
        ReadOnly Property Address() As String Implements INTERFACEs.IDeviceSettingsProperty.Address
            Get
                ' Read from the device on every call rather than stored, so two reads can differ
                ' if the device's address changes in between.
                Return _vDeviceImpl.Address
            End Get
        End Property

        ''' <summary>
        ''' gets Device baudrate
        ''' </summary>
        ReadOnly Property Baudrate() As Integer Implements INTERFACEs.IDeviceSettingsProperty.Baudrate
            Get
                Return _vDeviceImpl.Baudrate
            End Get
        End Property
        ''' <summary>
        ''' gets Device terminal
        ''' </summary>
        ReadOnly Property Terminal() As INTERFACEs.ITerminal Implements INTERFACEs.IDeviceSettingsProperty.Terminal
            Get
                Return _vDeviceImpl.Terminal
            End Get
        End Property

        ''' <summary>
        ''' gets the DeviceMethod
        ''' </summary>
        ReadOnly Property DeviceImpl() As INTERFACEs.IDevice
            Get
                Return _vDeviceImpl
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Forwards settings live in the same way as DeviceEventArgs, and adds the kind of setting that
    ''' changed.
    ''' </summary>
    Public Class DeviceSettingsChangedEventArgs
        Inherits System.EventArgs
        Implements INTERFACEs.IDeviceSettingsProperty

        Private _vDeviceImpl As INTERFACEs.IDevice
        ''' <summary>
        ''' Stored once in the constructor. It keeps naming the setting that triggered the event,
        ''' while the forwarded settings go on tracking the device.
        ''' </summary>
        Private _vChangedSetting As Enums.DeviceSettings

        ''' <summary>
        ''' Creates evant argument
        ''' </summary>
        Sub New(ByVal vDeviceImpl As INTERFACEs.IDevice, ByVal vChangedSetting As Enums.DeviceSettings)
            _vDeviceImpl = vDeviceImpl
            _vChangedSetting = vChangedSetting
        End Sub

        ''' <summary>
        ''' gets Device Address
        ''' </summary>
        ReadOnly Property Address() As String Implements INTERFACEs.IDeviceSettingsProperty.Address
            Get
                Return _vDeviceImpl.Address
            End Get
        End Property

        ''' <summary>
        ''' gets Device baudrate
        ''' </summary>
        ReadOnly Property Baudrate() As Integer Implements INTERFACEs.IDeviceSettingsProperty.Baudrate
            Get
                Return _vDeviceImpl.Baudrate
            End Get
        End Property
        ''' <summary>
        ''' gets Device terminal
        ''' </summary>
        ReadOnly Property Terminal() As INTERFACEs.ITerminal Implements INTERFACEs.IDeviceSettingsProperty.Terminal
            Get
                Return _vDeviceImpl.Terminal
            End Get
        End Property

        ''' <summary>
        ''' gets the DeviceMethod
        ''' </summary>
        ReadOnly Property DeviceImpl() As INTERFACEs.IDevice
            Get
                Return _vDeviceImpl
            End Get
        End Property

        ''' <summary>
        ''' gets the changed setting
        ''' </summary>
        ReadOnly Property ChangedSetting() As Enums.DeviceSettings
            Get
                Return _vChangedSetting
            End Get
        End Property
    End Class

End Namespace
