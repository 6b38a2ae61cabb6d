' Contract for an element of a device list tool: flags for port, device, sensor or parameter node
' and whether a value read is required. It also exposes the related device, settings, source
' object and parameter header, plus the selected node's colour, index and number.
Imports DALDATOR.API.Parameter

Namespace DALDATOR.Devices.Forms
Public Interface IDeviceListToolElement

	ReadOnly Property IsParameterNode() As Boolean
	ReadOnly Property PortSettings() As Devices.Settings
	ReadOnly Property TopLevelDevice() As Device
	ReadOnly Property ParameterHeader() As ParameterHeader
	ReadOnly Property SelectedNodeColor() As Drawing.Color
	ReadOnly Property SelectedNodeIndex() As Integer
	ReadOnly Property SelectedNodeNumber() As Integer

	ReadOnly Property ReadParameterValueRequired() As Boolean
	ReadOnly Property SourceObject() As Py
	ReadOnly Property IsDeviceNode() As Boolean
	ReadOnly Property IsSensorNode() As Boolean
	ReadOnly Property IsPortNode() As Boolean

End Interface
End Namespace
