''' <summary>
''' Wraps the discover run and cancel button bases. Only the run button carries the ToolboxItem
''' attribute, and neither adds behaviour.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class DiscoverRunButton
    Inherits DeviceButtonRunDiscover
    Public Sub New()
        MyBase.New()
    End Sub

End Class
Public Class DiscoverCancelButton
    Inherits DeviceButtonCancelDiscover
    Public Sub New()
        MyBase.New()
    End Sub


End Class
