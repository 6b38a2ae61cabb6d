' Selects available or supported parameters for a list tool; the values are fixed at 0 and 1.
Namespace DALDATOR.Devices.Forms.Settings
Public Enum DeviceParameterListToolShowOption
    AvailableParameters = 0
	SupportedParameters = 1
End Enum
End Namespace
