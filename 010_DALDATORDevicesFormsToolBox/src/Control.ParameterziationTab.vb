''' <summary>
''' Puts DeviceParameterTabControl in the designer toolbox as Parameterizing and adds no behaviour.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class Parameterizing
    Inherits DeviceParameterTabControl

    Public Sub New()
        MyBase.New()
    End Sub

End Class
