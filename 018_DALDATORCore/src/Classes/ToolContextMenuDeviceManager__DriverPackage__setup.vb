' Builds the right-click menu for one setup driver package and adds the items in a fixed order,
' with separators between the groups: the solution item, installing, showing in the file explorer,
' adding or deleting packages, and refreshing. Items that act on this one package receive the
' package itself. The install-all, add and refresh items receive only its DeviceManager.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Class ToolContextMenuDeviceManager__DriverPackage__setup
    Inherits ToolContextDeviceManager__core
    Sub New(driverPackage As IDriverPackage)
        MyBase.New(driverPackage.DeviceManager)

        Items.Add(New ToolMenuItemDeviceManager__FindSolution__T(driverPackage))
        Items.Add(New System.Windows.Forms.ToolStripSeparator)
        Items.Add(New ToolMenuItemDeviceManager__DriverPackage__setup__install(driverPackage))
        Items.Add(New ToolMenuItemDeviceManager__DriverPackages__setup__install(driverPackage.DeviceManager))
        Items.Add(New System.Windows.Forms.ToolStripSeparator)
        Items.Add(New ToolMenuItemDeviceManager__DriverPackage__setup__ShowInExplorer(driverPackage))
        Items.Add(New System.Windows.Forms.ToolStripSeparator)
        Items.Add(New ToolMenuItemDeviceManager__DriverPackage__setup__AddNewDriverPackage(driverPackage.DeviceManager))
        Items.Add(New ToolMenuItemDeviceManager__DriverPackage__setup__DeleteDriverPackage(driverPackage))

        Items.Add(New System.Windows.Forms.ToolStripSeparator)
        Items.Add(New ToolMenuItemDeviceManager__Refresh(driverPackage.DeviceManager))
    End Sub

End Class
End Namespace
