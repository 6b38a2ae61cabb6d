''' <summary>
''' Puts DeviceParameterDisplaysWithMenu in the designer toolbox as Display and adds no behaviour of
''' its own.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class Display

    Inherits DeviceParameterDisplaysWithMenu

    Public Sub New()
        MyBase.New()
    End Sub

End Class
