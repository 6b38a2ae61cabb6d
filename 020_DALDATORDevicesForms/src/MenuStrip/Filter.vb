' Filter choices for menu-strip content: everything, devices, the selection or parameters.
Namespace DALDATOR.Devices.Forms.MenuStrip
Public Enum Filter
	ALL
	Devices
    Selection
	Parameters
End Enum
End Namespace
