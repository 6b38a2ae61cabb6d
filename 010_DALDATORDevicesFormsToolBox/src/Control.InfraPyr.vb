''' <summary>
''' Puts DevicePyrApp in the designer toolbox as InfraPyr and adds nothing beyond the base
''' constructor.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class InfraPyr
	Inherits DevicePyrApp


	Public Sub New()
		MyBase.New()
	End Sub

End Class
