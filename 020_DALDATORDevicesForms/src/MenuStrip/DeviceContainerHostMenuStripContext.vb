' Builds a context menu for a device container host with two enum-backed items, one for the show
' option and one for the insert control mode of DeviceParameterContainerSettings. Both items are
' created for the same parent control and added through AddMenuItem. The value AddMenuItem returns
' is kept in a read-only field, so callers can reach each item later.
Imports System.ComponentModel
Imports DALDATOR.Devices.Forms.Settings

Namespace DALDATOR.Devices.Forms.MenuStrip
    <ToolboxItem(False)>
    Public Class DeviceContainerHostMenuStripContext
        Inherits DeviceContextMenuStrip

        Public ReadOnly DeviceContainerMenuStripItemShowOption As DeviceContainerHostMenuStripItemShowOption
        Public ReadOnly DeviceContainerHostMenuStripItemInsertControlMode As DeviceContainerHostMenuStripItemInsertControlMode

        Friend Sub New(parent As Control)
            DeviceContainerMenuStripItemShowOption = AddMenuItem(New DeviceContainerHostMenuStripItemShowOption(parent))
            DeviceContainerHostMenuStripItemInsertControlMode = AddMenuItem(New DeviceContainerHostMenuStripItemInsertControlMode(parent))
        End Sub
    End Class


    <ToolboxItem(False)>
    Public Class DeviceContainerHostMenuStripItemShowOption
        Inherits DeviceMenuStripItemEnum(Of DeviceParameterContainerSettings, DeviceParameterContainerToolShowOption)
        Public Sub New(parent As Control)
            ' The string goes to the generic enum item base, together with the settings and enum
            ' types named in the Inherits line; the insert-mode item below passes
            ' "InsertControlMode" the same way.
            MyBase.New(parent, "ShowOption")
        End Sub

    End Class
    <ToolboxItem(False)>
    Public Class DeviceContainerHostMenuStripItemInsertControlMode
        Inherits DeviceMenuStripItemEnum(Of DeviceParameterContainerSettings, DeviceContainerHostInsertControlMode)
        Public Sub New(parent As Control)
            MyBase.New(parent, "InsertControlMode")
        End Sub

    End Class
End Namespace
