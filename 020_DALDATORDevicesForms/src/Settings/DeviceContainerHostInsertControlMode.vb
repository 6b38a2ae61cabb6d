' Child layout modes; AtActiveControl shares DockVertical's value, so code cannot tell the two
' apart.
Namespace DALDATOR.Devices.Forms.Settings
Public Enum DeviceContainerHostInsertControlMode
    DockVertical
    DockHorizontal
    Grid
    AtActiveControl = DockVertical
End Enum
End Namespace
