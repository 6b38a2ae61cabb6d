' Builds the context menu for the USB device list: a find-solution item for the USBs owner, then
' rescan and update-by-best-package items, then refresh. Separators divide the groups, and every
' item shares one device manager.
Option Strict On

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs

Namespace Classes
Friend Class ToolContextMenuDeviceManager__USBs
    Inherits ToolContextDeviceManager__core

    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__TCollection__lateBinding(deviceManager, Enums.TNotifyOwner.USBs))
        Me.Items.Add(New ToolStripSeparator)
        Me.Items.Add(New ToolMenuItemDeviceManager__Rescan(deviceManager))
        Me.Items.Add(New ToolMenuItemDeviceManager__USBs__UpdateByBestDriverPackage(deviceManager))
        Me.Items.Add(New ToolStripSeparator)
        Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(deviceManager))
    End Sub

End Class
End Namespace
