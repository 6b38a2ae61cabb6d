' Builds a context menu that holds the single Configuration submenu for device files, created for
' the given parent and kept in a read-only field.
Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.MenuStrip

    <ToolboxItem(False)>
    Public Class DeviceFileMenuStripContext
        Inherits DeviceContextMenuStrip
        Public ReadOnly DeviceFileMenuStripItems As DeviceFileMenuStripItems

        Friend Sub New(parent As Control)
            DeviceFileMenuStripItems = AddMenuItem(New DeviceFileMenuStripItems(parent))
        End Sub
    End Class

End Namespace
