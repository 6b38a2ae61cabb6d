''' <summary>
''' Puts PortBusyLabel in the designer toolbox as PortStatusIndicator and adds nothing beyond the
''' base constructor.
''' </summary>
<System.ComponentModel.ToolboxItem(True)> _
Public Class PortStatusIndicator
	Inherits PortBusyLabel

	Public Sub New()
		MyBase.New()
	End Sub

End Class
