' Names the parent property, if any, tied to presentation activation: none, Visible or Enabled.
Namespace DALDATOR.Devices.Forms.Settings
Public Enum DevicePresentationParentActivateProperty
	None
	Visible
	Enabled
End Enum
End Namespace
