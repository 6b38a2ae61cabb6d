' Builds the right-click menu shown for one installed driver package. The constructor fills the
' strip in a fixed order: troubleshoot, uninstall this package, uninstall all installed packages,
' install from a folder, then refresh, with a separator between each pair. Only the first two
' items are bound to the package itself. The last three receive just its DeviceManager, so they
' act on the whole device manager rather than on the clicked entry.
Option Strict On

Imports System.Windows.Forms
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
Friend Class ToolContextMenuDeviceManager__DriverPackage__installed
        Inherits ToolContextDeviceManager__core

    Sub New(ByVal driverPackage As IDriverPackage)
        ' driverPackage is dereferenced here before anything else, so it must not be Nothing. Its
        ' DeviceManager also becomes the device manager of the base menu, which the items below
        ' share.
        MyBase.New(driverPackage.DeviceManager)

        ' --------------------------------------------------------------------------------
        ' find solution
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__T(driverPackage))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' uninstall
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackage__installed__Remove(driverPackage))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' groupmenu: uninstall all
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackages__installed__Remove(driverPackage.DeviceManager))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' install by dialog
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackage__installByDialog(driverPackage.DeviceManager))

        ' Seperator
        Me.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        ' --------------------------------------------------------------------------------
        ' refresh
        ' --------------------------------------------------------------------------------
        Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(driverPackage.DeviceManager))

    End Sub

End Class
End Namespace
