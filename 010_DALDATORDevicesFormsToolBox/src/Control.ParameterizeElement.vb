''' <summary>
''' Puts DeviceParameterComboBox in the designer toolbox as ParameterizeElement and adds no
''' behaviour.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class ParameterizeElement

    Inherits DeviceParameterComboBox

    Public Sub New()
        MyBase.New()
    End Sub
End Class
