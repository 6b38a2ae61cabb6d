''' <summary>
''' Puts the Forms DeviceNameLabel in the designer toolbox under this namespace and adds no
''' behaviour.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceNameLabel
    Inherits DALDATOR.Devices.Forms.DeviceNameLabel
    Public Sub New()
        MyBase.New()
    End Sub
End Class
