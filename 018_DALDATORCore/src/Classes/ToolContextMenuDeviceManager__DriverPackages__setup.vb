' Builds the context menu for the setup driver-package list: a late-bound find-solution item for
' the DRVs__setup owner, an install-all item, an add-package item and a refresh item. Separators
' divide the groups, and every item shares the same device manager.
Option Strict On

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
Friend Class ToolContextMenuDeviceManager__DriverPackages__setup
    Inherits ToolContextDeviceManager__core

    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__TCollection__lateBinding(deviceManager, Enums.TNotifyOwner.DRVs__setup))
        Me.Items.Add(New ToolStripSeparator)
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackages__setup__install(deviceManager))
        Me.Items.Add(New ToolStripSeparator)
        Me.Items.Add(New ToolMenuItemDeviceManager__DriverPackage__setup__AddNewDriverPackage(deviceManager))
        Me.Items.Add(New ToolStripSeparator)
        Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager))
    End Sub

End Class
End Namespace
