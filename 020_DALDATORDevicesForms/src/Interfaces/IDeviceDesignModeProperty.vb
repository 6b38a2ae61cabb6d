' Exposes a read-only DesignMode flag that callers can query through this interface.
Namespace DALDATOR.Devices.Forms.Interfaces
Public Interface IDeviceDesignModeProperty
	ReadOnly Property DesignMode() As Boolean
End Interface
End Namespace
