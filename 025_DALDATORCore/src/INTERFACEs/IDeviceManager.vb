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
End Interface
End Namespace
