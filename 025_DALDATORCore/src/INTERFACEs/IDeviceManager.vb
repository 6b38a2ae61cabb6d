' Holds the state of one discovery session: the device templates to try, the ports and devices
' found, the chosen parameters and the shared measurement. Discover starts the search, and its
' progress is also kept in DiscoverAsyncProgress.
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Classes

Namespace INTERFACEs
Public Interface IDeviceManager
    Inherits IDisposableEx

    Event ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
    Event ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)

    ''' <summary>
    ''' Returns a progress object, not the discovered devices.
    ''' </summary>
    Function Discover() As DiscoverAsyncProgress

    Property DevicesTemplates As DeviceCollection
    ''' <summary>
    ''' Read-only, unlike FoundDevices, so callers cannot replace it.
    ''' </summary>
    ReadOnly Property FoundPorts As PortCollection
    Property FoundDevices As DeviceCollection
    Property SelectedParams As ParamSelection
    ReadOnly Property AvailablePorts As PortCollection
    ReadOnly Property DiscoverAsyncProgress As DiscoverAsyncProgress
    ReadOnly Property InvokableForm As System.Windows.Forms.Form
    Property Measurement As IPointStreamMeasurement
End Interface
End Namespace
