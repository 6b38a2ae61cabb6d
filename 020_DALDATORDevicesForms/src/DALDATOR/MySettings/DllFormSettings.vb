' Module-wide shared state: two friend fields, one starting at the device default back colour, and
' one DiscoverSettings instance created once.
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.MySettings
Module DllFormSettings
    Friend __bini As Boolean
    Friend __binder As System.Drawing.Color = DllDeviceSettings.DefaultBackColor
    Public ReadOnly DiscoverSettings As New DevicePresentationSettings(True)
End Module
End Namespace
