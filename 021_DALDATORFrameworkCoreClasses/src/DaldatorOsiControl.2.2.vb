' Part of DaldatorOsiControl, a zoom control that implements IOsiControl, ICsharpOsiControl and
' IFotGraphControl. This part only stores the optional channel template and exposes it for
' reading.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs

Imports System.Windows.Forms

Namespace DALDATOR.Framework.Core.Classes
<TypeConverter(GetType(ExpandableObjectConverter)),
	ToolboxBitmap("C:\DALDATOR\FrameWork\CarSystemControl\Control\Resources\OsiControl16x16.png"),
	DebuggerDisplay("{ToString}")> _
Partial Public Class DaldatorOsiControl
	Inherits DaldatorZoomControl
	Implements IOsiControl
	Implements ICsharpOsiControl
	Implements IFotGraphControl


#Region " OsiChannelTemplate "
	''' <summary>
	''' Set only by SetOsiChannelTemplate; when Nothing, CreateOsiChannel makes a plain OsiChannel.
	''' </summary>
	Private _OsiChannelTemplate As IOsiChannel

	''' <summary>
	''' The property is Get-only, so outside code can read the template but cannot assign it through
	''' this property.
	''' </summary>
	Public ReadOnly Property OsiChannelTemplate() As IOsiChannel
		Get
			' Returns Nothing until a template has been stored, because the field starts unset.
			Return _OsiChannelTemplate
		End Get
	End Property
#End Region

End Class
End Namespace
