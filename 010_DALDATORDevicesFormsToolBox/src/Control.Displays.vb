''' <summary>
''' Puts DeviceParameterDisplaysWithMenu in the toolbox as Displays. It does exactly what Display
''' does.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class Displays

    Inherits DeviceParameterDisplaysWithMenu

    Public Sub New()
        MyBase.New()
    End Sub

End Class
