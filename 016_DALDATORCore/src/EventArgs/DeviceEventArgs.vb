' Event data that holds a device reference and reads Address, Baudrate and Terminal from it at
' each access, not as copies, so a handler sees the device's current settings.
Imports DALDATOR.Core.INTERFACEs

Namespace EventArgs
    Public Class DeviceEventArgs
        Inherits System.EventArgs
        Implements IDeviceSettingsProperty

        ''' <summary>
        ''' vDeviceImpl is stored as given; if it is Nothing, reading any of the settings properties
        ''' throws a NullReferenceException.
        ''' </summary>
        Public Sub New(vDeviceImpl As IDevice)
            _vDeviceImpl = vDeviceImpl
        End Sub
        Private _vDeviceImpl As IDevice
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
    End Class
End Namespace
