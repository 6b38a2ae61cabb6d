' Moves the sample windows of the channels forward in time, using the current time unless a date
' is given. If a spread of samples was requested, the X range is spread first, before any channel
' shifts.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Runtime.CompilerServices
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl


	''' <summary>
	''' Shifts the samples for all OSI channels.
	''' </summary>
	Public Overridable Sub ShiftSamples() Implements INTERFACEs.IOsiControl.ShiftSamples
		Me.ShiftSamples(DateTime.Now)
	End Sub
	Public Overridable Sub ShiftSamples(ByVal curDate As Date) Implements INTERFACEs.IOsiControl.ShiftSamples
		If _spreadSampleCalled Then spreadRangeX()
		For Each channel As IOsiChannel In Me.OsiChannels
			channel.ShiftSamples(curDate)
		Next
	End Sub


	''' <summary>
	''' Uses the current time and passes it, with the index, to the overload taking both.
	''' </summary>
	Public Overridable Sub ShiftSamples(ByVal channelIndex As Integer) Implements INTERFACEs.IOsiControl.ShiftSamples
		Me.ShiftSamples(channelIndex, DateTime.Now)
	End Sub

End Class
End Namespace
