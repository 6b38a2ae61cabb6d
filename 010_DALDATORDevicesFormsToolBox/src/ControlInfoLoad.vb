''' <summary>
''' Wraps five progress bar bases, for device load, file load, dispose, discover and connect, as
''' toolbox items. Each constructor only calls its base constructor.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class LoadingDevice
    Inherits DeviceProgressBarLoad
    Public Sub New()
        MyBase.New()
    End Sub
End Class

<System.ComponentModel.ToolboxItem(True)> _
Public Class LoadingFile
Inherits DeviceProgressBarFileLoad
Public Sub New()
        MyBase.New()
    End Sub
End Class
''' <summary>
''' ClosingApp wraps the dispose progress bar. It takes its name from the app closing rather than
''' from its base.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class ClosingApp
    Inherits DeviceProgressBarDispose
Public Sub New()
MyBase.New()
End Sub
End Class

<System.ComponentModel.ToolboxItem(True)> _
Public Class DiscoveringDevices
    Inherits DeviceProgressBarDiscover
    Public Sub New()
        MyBase.New()
    End Sub
End Class

''' <summary>
''' ConnectingDevice, like the other four, adds no members, so all of its progress behaviour comes
''' from DeviceProgressBarConnect.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class ConnectingDevice
    Inherits DeviceProgressBarConnect
    Public Sub New()
        MyBase.New()
    End Sub
End Class
