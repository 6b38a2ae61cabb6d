' Chooses whether a device list shows measurable parameters, all supported parameters, or only
' devices and sensors.
Namespace DALDATOR.Devices.Forms.Settings
Public Enum DeviceListShowOption
	ShowOnlyMeasrableParameters
	ShowAllSupportedParameters
    ShowOnlyDevicesAndSensors
End Enum
End Namespace
