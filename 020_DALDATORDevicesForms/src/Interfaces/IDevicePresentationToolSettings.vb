Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms.Interfaces
''' <summary>
''' Tools with settings of their own type T.
''' </summary>
Public Interface IDevicePresentationToolSettings(Of T)
    Property Settings() As T
End Interface
End Namespace
