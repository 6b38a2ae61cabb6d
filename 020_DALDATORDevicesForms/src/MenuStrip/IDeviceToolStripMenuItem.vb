' Friend contract for menu items that expose their drop-down items and a presentation refresh.
Namespace DALDATOR.Devices.Forms.MenuStrip
Friend Interface IDeviceToolStripMenuItem
	ReadOnly Property DropDownItems() As ToolStripItemCollection
	Sub UpdatePresentation()
End Interface
End Namespace
