Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms.Interfaces
''' <summary>
''' Tools with settings of their own type T; DiscoverSettings are the settings a discovery started
''' from the tool runs with.
''' </summary>
Public Interface IDevicePresentationToolSettings(Of T As DevicePresentationSettings)
    Property Settings() As T
    ReadOnly Property DiscoverSettings() As DevicePresentationSettings
End Interface
End Namespace
