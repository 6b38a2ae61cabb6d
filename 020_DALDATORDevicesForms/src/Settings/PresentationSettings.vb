Imports DALDATOR.Devices.Forms.Settings
Imports System.Drawing.Design
Imports DALDATOR.Framework.Core.Serialization

Namespace DALDATOR.Devices.Forms.Settings
	
End Namespace
