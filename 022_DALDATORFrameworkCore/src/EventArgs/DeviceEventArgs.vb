' Two event argument classes wrap an IDevice and expose its Address, Baudrate and Terminal through
' IDeviceSettingsProperty. Those three are read from the device each time they are accessed, so a
' handler sees the device's current values, not a snapshot from when the event was raised.
' DeviceSettingsChangedEventArgs adds which setting changed, and that value is captured once in
' the constructor.
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Namespace EventArgs
    Public Class DeviceEventArgs
        Inherits System.EventArgs
        Implements IDeviceSettingsProperty
        ''' <summary>
        ''' Must be non-Nothing, because every forwarding property dereferences it.
        ''' </summary>
        Private _vDeviceImpl As IDevice


        Public Sub New(ByVal vDeviceImpl As IDevice)
            _vDeviceImpl = vDeviceImpl
        End Sub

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

        Public ReadOnly Property Terminal As ITerminal Implements IDeviceSettingsProperty.Terminal
            Get
                Return _vDeviceImpl.Terminal
            End Get
        End Property

        Public ReadOnly Property DeviceImpl As IDevice
            Get
                Return _vDeviceImpl
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Repeats DeviceEventArgs' members instead of inheriting from it, so neither type can be
    ''' assigned to the other.
    ''' </summary>
    Public Class DeviceSettingsChangedEventArgs
        Inherits System.EventArgs
        Implements IDeviceSettingsProperty

        Private _vDeviceImpl As IDevice
        ''' <summary>
        ''' Fixed at construction, unlike Address, Baudrate and Terminal, which follow the device.
        ''' </summary>
        Private _vChangedSetting As DeviceSettings


        Public Sub New(ByVal vDeviceImpl As IDevice, ByVal vChangedSetting As DeviceSettings)
            _vDeviceImpl = vDeviceImpl
            _vChangedSetting = vChangedSetting
        End Sub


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

        Public ReadOnly Property Terminal As ITerminal Implements IDeviceSettingsProperty.Terminal
            Get
                Return _vDeviceImpl.Terminal
            End Get
        End Property

        ''' <summary>
        ''' Lets a handler reach members of the device beyond the three that the interface forwards.
        ''' </summary>
        Public ReadOnly Property DeviceImpl As IDevice
            Get
                Return _vDeviceImpl
            End Get
        End Property

        ''' <summary>
        ''' Gets the changed device setting
        ''' </summary>
        Public ReadOnly Property ChangedSetting As DeviceSettings
            Get
                Return _vChangedSetting
            End Get
        End Property

    End Class

End Namespace
