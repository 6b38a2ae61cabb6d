' Lets a type expose a DevicePresentationSettings instance through the read-only DiscoverSettings
' property.
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms.Interfaces
Public Interface IDevicePresentationSettings
    ReadOnly Property DiscoverSettings() As DevicePresentationSettings
End Interface
End Namespace
