''' <summary>
''' Shown in the designer toolbox; all behaviour comes from DeviceListTabControl. Its pages are
''' the three list views its menus know (devices, parameters, selection of measurable parameters).
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceList
    Inherits DeviceListTabControl
    Public Sub New()
        MyBase.New()
        AddTabPage("Devices", Nothing, DALDATOR.Devices.Forms.MenuStrip.Filter.Devices, New DeviceListTreeView, New DALDATOR.Devices.Forms.Settings.DeviceListSettings(False, True, True, False, DALDATOR.Devices.Forms.Settings.DeviceListShowOption.ShowOnlyDevicesAndSensors))
        AddTabPage("Parameters", Nothing, DALDATOR.Devices.Forms.MenuStrip.Filter.Parameters, New DeviceListTreeView, New DALDATOR.Devices.Forms.Settings.DeviceListSettings(False, False, True, True, DALDATOR.Devices.Forms.Settings.DeviceListShowOption.ShowAllSupportedParameters))
        AddTabPage("Selection", Nothing, DALDATOR.Devices.Forms.MenuStrip.Filter.Selection, New DeviceListTreeView, New DALDATOR.Devices.Forms.Settings.DeviceListSettings(True, False, True, True, DALDATOR.Devices.Forms.Settings.DeviceListShowOption.ShowOnlyMeasrableParameters))
    End Sub
End Class
