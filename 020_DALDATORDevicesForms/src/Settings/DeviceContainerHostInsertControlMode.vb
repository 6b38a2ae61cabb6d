Namespace DALDATOR.Devices.Forms.Settings
''' <summary>
''' DeviceContainerDAQ rebuilds its children for both Dock modes and only adds them for Grid.
''' </summary>
Public Enum DeviceContainerHostInsertControlMode
    DockVertical
    DockHorizontal
    Grid
    ''' <summary>New displays go in at the active control (014 Form3 sets it).</summary>
    AtActiveControl
End Enum
End Namespace
