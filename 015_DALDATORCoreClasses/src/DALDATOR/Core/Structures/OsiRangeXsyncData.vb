' Captures a channel's X range, zoom range, X shift and start date in one value, with the range
' and zoom offset back by the channel's RangeXshift so they hold coordinates without that shift.
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.INTERFACEs

Namespace Global.DALDATOR.Core.Structures

	<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	Public Structure OsiRangeXsyncData

		Dim RangeX As RangeF
		Dim RangeXzoom As RangeF
		Dim RangeXshift As Double
		Dim RangeXstartDate As Date

		Public Sub New(ByVal channel As IOsiChannel)
			Me.RangeX = CType(channel, ICarSystem).RangeX
			Me.RangeXzoom = CType(channel, IZoomControl).RangeXzoom
			Me.RangeXshift = channel.RangeXshift
			Me.RangeXstartDate = CType(channel, IScaling).RangeXstartDate
			Me.RangeX = Me.RangeX.Shift(-Me.RangeXshift)
			Me.RangeXzoom = Me.RangeXzoom.Shift(-Me.RangeXshift)
		End Sub

	End Structure

End Namespace
