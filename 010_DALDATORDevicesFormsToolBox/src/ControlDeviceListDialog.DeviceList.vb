''' <summary>
''' Shown in the designer toolbox; all behaviour comes from DeviceListTabControl.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DeviceList
    Inherits DeviceListTabControl
    Public Sub New()
        MyBase.New()
    End Sub
End Class
