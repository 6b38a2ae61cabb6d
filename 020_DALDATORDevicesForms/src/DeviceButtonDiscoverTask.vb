' Chooses which discovery action a DeviceButtonDiscover performs and which visibility flag enables
' it.
Namespace DALDATOR.Devices.Forms
Public Enum DeviceButtonDiscoverTask
	Run
	Cancel
	Skip
End Enum
End Namespace
