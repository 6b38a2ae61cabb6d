' Declares device contracts in four parts that IDevice combines: IPARAM property sets filled by
' LoadProperties, parameter sets filled by LoadParameters, events for opening, settings changes
' and closing, and the open/close life cycle. IDevice also brings in IDeviceSettings, IDisposable
' and IError, and reports open, loading and disposed state. Protocol and terminal access are
' exposed as IProtocol and ITerminal.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Classes.MilliSec
Imports DALDATOR.Framework.Core.Obsolete.INTERFACEs
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs

#Region "IDeviceProperties-Interface"
    ''' <summary>
    ''' Interface for devices properties
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IDeviceProperties
        Sub LoadProperties()
        ReadOnly Property Name As IPARAM
        ReadOnly Property SerialNumber As IPARAM
        ReadOnly Property ArticleNumber As IPARAM
        ReadOnly Property ID As IPARAM
        ReadOnly Property St As IPARAM
        ReadOnly Property Su As IPARAM
        ReadOnly Property pa As IPARAM
        ReadOnly Property FirmwareVersion As IPARAM
        ReadOnly Property MeasurementRange As IPARAM
    End Interface
#End Region

#Region "IDeviceParameters-Interface"
    ''' <summary>
    ''' Interface for devices parameters
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IDeviceParameters
        Sub LoadParameters()
        ''' <summary>
        ''' Parameters returns every parameter as an IPARAM array, while Emissivity, Unit and
        ''' Temperature are typed by members of Pyrom rather than by IPARAM.
        ''' </summary>
        ReadOnly Property Parameters As IPARAM()
        ReadOnly Property Emissivity As Pyrom.Emissivity
        ReadOnly Property Unit As Pyrom.Unit
        ReadOnly Property Temperature As Pyrom.Temperature
    End Interface
#End Region

#Region "IDeviceEvents-Interface"
    ''' <summary>
    ''' Interface for devices event call
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IDeviceEvents : Inherits ITimeOutEvents

        ''' <summary>
        ''' Each device event has an On method taking only its event args and a delegate matching
        ''' that method; ITimeOutEvents supplies further events.
        ''' </summary>
        Event _EDeviceOpened(ByVal sender As Object, ByVal e As EventArgs.DeviceEventArgs)
        Sub OnDeviceOpened(ByVal e As EventArgs.DeviceEventArgs)
        Delegate Sub OnDeviceOpenedDelegate(ByVal e As EventArgs.DeviceEventArgs)

        Event _EDeviceSettingsChanged(ByVal sender As Object, ByVal e As EventArgs.DeviceSettingsChangedEventArgs)
        Sub OnDeviceSettingsChanged(ByVal e As EventArgs.DeviceSettingsChangedEventArgs)
        Delegate Sub OnDeviceSettingsChangedDelegate(ByVal e As EventArgs.DeviceSettingsChangedEventArgs)

        Event _EDeviceClosed(ByVal sender As Object, ByVal e As EventArgs.DeviceEventArgs)
        Sub OnDeviceClosed(ByVal e As EventArgs.DeviceEventArgs)
        Delegate Sub OnDeviceClosedDelegate(ByVal e As EventArgs.DeviceEventArgs)

    End Interface
#End Region

#Region "IDevice-Interface"
    ''' <summary>
    ''' Interface for devices properties events method and properties
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IDevice : Inherits IDeviceProperties, IDeviceEvents, IDeviceSettings, IDeviceParameters, IDisposable, IError
        ''' <summary>
        ''' Open and Close take no arguments, so port and protocol choices must already be in place,
        ''' for example through IDeviceSettings.
        ''' </summary>
        Sub Open()

        Sub Close()
        ReadOnly Property IsOpend As Boolean
        ReadOnly Property IsLoading As Boolean ' Lade Phase von Gerät
#If 1 Then
        ''' <summary>
        ''' #If 1 always evaluates as true, so CurProtocol and Terminal are always compiled into the
        ''' interface.
        ''' </summary>
        ReadOnly Property CurProtocol As IProtocol
        ReadOnly Property Terminal As ITerminal
#End If
        ''' <summary>
        ''' IsDisposed sits beside Dispose from IDisposable, so callers can check it before using
        ''' the device.
        ''' </summary>
        ReadOnly Property IsDisposed As Boolean
    End Interface
#End Region

End Namespace
