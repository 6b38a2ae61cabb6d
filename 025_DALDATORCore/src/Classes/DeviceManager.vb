' Holds the device templates, the ports those templates can use, the ports and devices found by
' discovery, the parameter selection and the point-stream measurement. The constructor registers
' two device templates and builds AvailablePorts from their port templates. Discover starts a run
' on the single DiscoverAsyncProgress object, which then drives this class through two events.
' Begin resets the selection and rebuilds the ports; DeviceAdded collects the ports of the found
' devices. Param load and upload events are relayed as this manager's own events until Dispose
' unhooks them.
Imports System.ComponentModel
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.COMMANDs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Classes

Namespace Classes

    Public Class DeviceManager : Implements IDeviceManager

        Friend _devicesTemplates As DeviceCollection
        Friend _selectedParams As ParamSelection
        Friend _discover As Discover
        Friend _measurement As IPointStreamMeasurement
        Friend WithEvents _discoverAsyncProgress As DiscoverAsyncProgress

#Region "Constructor and Dispose"

        Public Sub New()
            _devicesTemplates = New DeviceCollection
            _selectedParams = New ParamSelection
            _discover = New Discover
            ' The measurement receives this manager, and the progress object created next is the
            ' store that FoundDevices reads and writes through.
            _measurement = New PointStreamMeasurement(Me)
            _discoverAsyncProgress = New DiscoverAsyncProgress

            ' Both port collections must exist, and the templates must be added, before
            ' ctrAvailablePorts runs. That method enumerates DevicesTemplates and replaces
            ' _availablePorts.
            _foundPorts = New PortCollection
            _availablePorts = New PortCollection

            DevicesTemplates.add(New Series600SensorDevice) '' add Device to System 
            DevicesTemplates.add(New DaldatorDevice)

            ctrAvailablePorts()

            ' Dispose(True) removes both relays.
            AddHandler Param.ParamLoadedEx, AddressOf Me.OnParamLoaded
            AddHandler Param.ParamUploadedEx, AddressOf Me.OnParamUploaded
        End Sub

        ReadOnly Property IsDisposed As Boolean Implements IDisposableEx.IsDisposed
            Get
                Return _isDisposed
            End Get
        End Property
        Private _isDisposed As Boolean


        ''' <summary>
        ''' Only the measurement and the Param event handlers are released here, and only once; the flag is set even when
        ''' disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._isDisposed Then
                If disposing Then
                    RemoveHandler Param.ParamLoadedEx, AddressOf Me.OnParamLoaded
                    RemoveHandler Param.ParamUploadedEx, AddressOf Me.OnParamUploaded
                    If Not Me.Measurement Is Nothing Then
                        Me.Measurement.Dispose()
                        Me.Measurement = Nothing
                    End If

                End If
            End If
            Me._isDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

#Region "Discover Devices"

        Public Function Discover() As DiscoverAsyncProgress Implements IDeviceManager.Discover
            ' Passes this manager and its one progress object. The same DiscoverAsyncProgress
            ' instance is reused for every run, so the handlers in this class stay attached across
            ' runs.
            Return _discover.i(Me, DiscoverAsyncProgress)
        End Function

        Private Sub _discoverAsyncProgress_Begin(ByVal sender As Object, ByVal e As DiscoverBeginEventArgs) Handles _discoverAsyncProgress.Begin
            ' Each discovery run starts clean: earlier parameter selections and found ports are
            ' dropped, and available ports are rebuilt from the current templates.
            SelectedParams.Clear()
            ctrAvailablePorts()
            FoundPorts.Clear()
        End Sub

        Private Sub _discoverAsyncProgress_DeviceAdded(ByVal sender As Object, ByVal e As DiscoverDeviceEventArgs) Handles _discoverAsyncProgress.DeviceAdded
            ' Each DeviceAdded event walks the whole FoundDevices list, not just the new device,
            ' and relies on the duplicate check below to skip ports already recorded.
            For Each device As IDevice In FoundDevices
                Dim addtofound As Boolean = True

                For Each port As IPORT In _foundPorts
                    ' Ports are compared with Equals, so devices sharing a port yield one entry.
                    ' For example, devices on ports P, P and Q leave FoundPorts holding P and Q.
                    If port.Equals(device.Port) Then
                        addtofound = False : Exit For
                    End If
                Next

                If addtofound = True Then _foundPorts.Add(device.Port)
            Next
        End Sub

        Private _foundPorts As PortCollection
        Private _availablePorts As PortCollection
        Friend Sub ctrAvailablePorts()

            ' Ports from the previous build are disposed before being dropped. Any port taken from
            ' AvailablePorts earlier is therefore disposed after a rebuild, which also happens at
            ' each discovery Begin.
            If Not _availablePorts Is Nothing Then
                For Each port As IPORT In _availablePorts
                    port.Dispose()
                Next
                _availablePorts.Clear()
            End If

            Dim collect As New PortCollection
            For Each device As IDevice In DevicesTemplates
                Dim ports() As IPORT = device.PortTemplates
                For i = 0 To ports.Length - 1
                    Dim port = ports(i)
                    collect.add(port)
                    ' This back-reference lets the merge step below tell which template each port
                    ' template belongs to.
                    port.Device = device
                Next
            Next

            Dim lst As New PortCollection
            For Each ref As IPort In collect
                ' Each template port lists concrete ports. Equal ports from different templates
                ' merge into one entry whose Devices lists every template that can use it. For
                ' example, if both templates report a port equal to X, AvailablePorts holds a
                ' single X with both templates in its Devices.
                For Each port As IPORT In ref.AvailablePorts
                    Dim found As IPort = Nothing
                    For Each lstitem As IPort In lst
                        If lstitem.Equals(port) Then
                            found = lstitem : Exit For
                        End If
                    Next
                    If found Is Nothing Then
                        found = port
                        lst.Add(port)
                    End If
                    If found.Devices.Contains(ref.Device) = False Then
                        found.Devices.Add(ref.Device)
                    End If
                Next
            Next
            ' The new list is published only after it is fully built.
            _availablePorts = lst
        End Sub

#End Region

#Region "Event Proxies -Param"

        Protected Sub OnParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
            ' Relays the event with the original sender and arguments unchanged.
            RaiseEvent ParamLoaded(sender, e)
        End Sub
        Public Event ParamLoaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Implements IDeviceManager.ParamLoaded

        Protected Sub OnParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs)
            RaiseEvent ParamUploaded(sender, e)
        End Sub
        Public Event ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Implements IDeviceManager.ParamUploaded

#End Region

        Public Property DevicesTemplates As DeviceCollection Implements IDeviceManager.DevicesTemplates
            Get
                Return _devicesTemplates
            End Get
            Set(ByVal value As DeviceCollection)
                _devicesTemplates = value
            End Set
        End Property
        Public ReadOnly Property FoundPorts As PortCollection Implements IDeviceManager.FoundPorts
            Get
                Return _foundPorts
            End Get
        End Property
        Public Property FoundDevices As DeviceCollection Implements IDeviceManager.FoundDevices
            Get
                ' There is no separate field here: found devices live on the progress object and
                ' are shared with whatever fills it during discovery.
                Return DiscoverAsyncProgress.FoundDevices
            End Get
            Set(ByVal value As DeviceCollection)
                DiscoverAsyncProgress.FoundDevices = value
            End Set
        End Property
        Public Property SelectedParams As ParamSelection Implements IDeviceManager.SelectedParams
            Get
                Return _selectedParams
            End Get
            Set(ByVal value As ParamSelection)
                _selectedParams = value
            End Set
        End Property
        Public ReadOnly Property AvailablePorts As PortCollection Implements IDeviceManager.AvailablePorts
            Get
                Return _availablePorts
            End Get
        End Property
        Public ReadOnly Property DiscoverAsyncProgress As DiscoverAsyncProgress Implements IDeviceManager.DiscoverAsyncProgress
            Get
                Return _discoverAsyncProgress
            End Get
        End Property
        ''' <summary>
        ''' Although Protected, this is reachable through IDeviceManager; DeviceAddButton.setState
        ''' uses it to marshal calls onto the UI thread.
        ''' </summary>
        Protected ReadOnly Property InvokableForm As Windows.Forms.Form Implements IDeviceManager.InvokableForm
            Get
                Return FormEx.InvokableForm
            End Get
        End Property
        Public Property Measurement As IPointStreamMeasurement Implements IDeviceManager.Measurement
            Get
                Return _measurement
            End Get
            Set(ByVal value As IPointStreamMeasurement)
                ' The setter does not dispose a replaced measurement; only Dispose(True) disposes
                ' the current one and then clears it.
                _measurement = value
            End Set
        End Property
    End Class

End Namespace
