' Passes a font change down to the channels. The base font is always set first. Each channel is
' then cast to ICarSystem and given the same font, unless the channel list does not exist yet.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Drawings
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl


	''' <summary>Sets the font of all osi channels.</summary>
	Public Overrides Sub SetFont(ByVal value As Font) Implements INTERFACEs.IOsiControl.SetFont
		MyBase.SetFont(value)
		If Me.OsiChannels Is Nothing Then Exit Sub
		For Each channel As IOsiChannel In Me.OsiChannels
			' The cast throws if a channel does not implement ICarSystem.
			DirectCast(channel, ICarSystem).SetFont(value)
		Next

	End Sub

End Class
End Namespace
