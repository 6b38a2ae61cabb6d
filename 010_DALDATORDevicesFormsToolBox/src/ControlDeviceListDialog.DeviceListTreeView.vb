''' <summary>
''' Puts the Forms DeviceListTreeView in the toolbox. DeviceList builds each of its pages on it.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceListTreeView
    Inherits DALDATOR.Devices.Forms.DeviceListTreeView
    Public Sub New()
        MyBase.New()
    End Sub
End Class
