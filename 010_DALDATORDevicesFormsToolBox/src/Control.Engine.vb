''' <summary>
''' Puts DeviceControl in the designer toolbox as Engine and adds nothing beyond the base
''' constructor.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class Engine
    Inherits DeviceControl
    Public Sub New()
        MyBase.New()
    End Sub
End Class
