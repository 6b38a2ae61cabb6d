Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
''' <summary>
''' Progress of one discovery run: its events, the cancel flag and the devices found.
''' </summary>
Public Class DiscoverAsyncProgress

    Public Event Begin(ByVal sender As Object, ByVal e As DiscoverBeginEventArgs)
    Public Event PortCreated(ByVal sender As Object, ByVal e As DiscoverPortCreatedEventArgs)
    Public Event PortProgressed(ByVal sender As Object, ByVal e As DiscoverPortProgressEventArgs)
    Public Event DeviceFound(ByVal sender As Object, ByVal e As DiscoverDeviceCancelEventArgs)
    Public Event DeviceAdded(ByVal sender As Object, ByVal e As DiscoverDeviceEventArgs)
    Public Event PortCompleted(ByVal sender As Object, ByVal e As DiscoverPortCompletedEventArgs)
    Public Event Completed(ByVal sender As Object, ByVal e As System.EventArgs)

    Friend _cancel As Boolean
    Friend _running As Boolean

    Public Property FoundDevices As New DeviceCollection

    Public ReadOnly Property Running As Boolean
        Get
            Return _running
        End Get
    End Property

    Public ReadOnly Property CancellationPending As Boolean
        Get
            Return _running AndAlso _cancel
        End Get
    End Property

    Public Sub Cancel()
        If _running Then _cancel = True
    End Sub

    Friend Sub RaisBegin()
        _cancel = False
        _running = True
        FoundDevices.Clear()
        RaiseEvent Begin(Me, New DiscoverBeginEventArgs)
    End Sub

    Friend Sub RaisCompleted()
        _running = False
        _cancel = False
        RaiseEvent Completed(Me, System.EventArgs.Empty)
    End Sub

    Friend Sub RaisPortCreated(ByVal e As DiscoverPortCreatedEventArgs)
        RaiseEvent PortCreated(Me, e)
    End Sub

    Public Sub RaisPortProgressed(ByVal e As DiscoverPortProgressEventArgs)
        RaiseEvent PortProgressed(Me, e)
    End Sub

    Friend Sub RaisPortCompleted(ByVal e As DiscoverPortCompletedEventArgs)
        RaiseEvent PortCompleted(Me, e)
    End Sub

    ''' <summary>
    ''' A found device is taken unless a DeviceFound handler cancels it, then it is added.
    ''' Returns whether the device was taken.
    ''' </summary>
    Public Function RaisDeviceFound(ByVal e As DiscoverDeviceCancelEventArgs) As Boolean
        RaiseEvent DeviceFound(Me, e)
        If e.Cancel Then Return False
        FoundDevices.Add(e.Device)
        RaisDeviceAdded(e)
        Return True
    End Function

    ''' <summary>
    ''' A device is added while its port is open (found by discovery, or chosen by hand in
    ''' DeviceAddDialog): its header is loaded before the handlers list it.
    ''' </summary>
    Public Sub RaisDeviceAdded(ByVal e As DiscoverDeviceEventArgs)
        e.Device.LoadDeviceHeader(2000)
        RaiseEvent DeviceAdded(Me, e)
    End Sub

End Class
End Namespace
