''' <summary>
''' Puts the Forms DeviceListComboBox in the designer toolbox under this namespace and adds no
''' behaviour.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceListCombobox
    Inherits DALDATOR.Devices.Forms.DeviceListComboBox
    Public Sub New()
        MyBase.New()
    End Sub

End Class
