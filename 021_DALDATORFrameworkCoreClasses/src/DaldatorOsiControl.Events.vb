' Wires the control to its child channels and relays channel events. When a control is added, the
' zoom-range state is updated for it. If the added control is a channel, it also gets its
' handlers, fills the control, and the same-scaling bounds are recomputed. Removal undoes the
' handlers and docking. Selected window messages reach the control and every channel except the
' one that created them, so they react as one surface.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " DALDATOR.Framework.Core.INTERFACEs.IOsiControl Members"

	''' <summary>
	''' Re-raises a channel's unique-state change as the control's own event, with the control as
	''' sender and the channel's event data unchanged.
	''' </summary>
	Protected Overridable Sub OnChannelUniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs)
		RaiseEvent _UniqueChanged(Me, e)
	End Sub

	Public Event _UniqueChanged As IOsiControl._UniqueChangedEventHandler Implements IOsiControl._UniqueChanged

#End Region

#Region " Controls "

	Private Sub DaldatorOsiControl_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
		' This runs for any added control, before the type check, so non-channel controls also
		' reach it.
		setState_channels_RangeZoom_XY(e)
		If Not TypeOf e.Control Is IOsiChannel Then Exit Sub
		AddChannelHandlers(DirectCast(e.Control, IOsiChannel))
		addChannelHandlers_sampled_shift(DirectCast(e.Control, IOsiChannel))
		e.Control.Dock = DockStyle.Fill
		SetStateSameScalingChannelBounds()
	End Sub

	Private Sub DaldatorOsiControl_ControlRemoved(ByVal sender As Object, ByVal e As ControlEventArgs)
		If Not TypeOf e.Control Is IOsiChannel Then Exit Sub
		RemoveChannelHandlers(DirectCast(e.Control, IOsiChannel))
		removeChannelHandlers_sampled_shift(DirectCast(e.Control, IOsiChannel))
		e.Control.Dock = DockStyle.None
	End Sub

	Private Sub Me__EWindowsMessageCreated(ByVal sender As Object, ByVal e As WindowsMessageCreatedEventArgs)
		Dim msgHex As String
		Dim channel As OsiChannel
		Dim winMessage As Message = e.Message

		' Hex gives no leading zeros, so the code is padded to four characters; for example, 0x201
		' gives "201", which becomes "0201". Codes wider than four digits stay longer and match no
		' case.
		msgHex = Hex(winMessage.Msg)
		Do While msgHex.Length < 4
			msgHex = "0" & msgHex
		Loop

		Select Case msgHex
			Case "0200", "0203", "0201", "0202", "0206", "0204", "0205"
				' The creator is skipped, so a message never goes back to its source. winMessage
				' is reloaded from e.Message before each call, so every receiver starts from the
				' original message.
				If sender IsNot Me Then
					winMessage = e.Message
					Me.WndProcEx(winMessage)
				End If
				For Each channel In OsiChannels
					If channel IsNot sender Then
						winMessage = e.Message
						channel.WndProcEx(winMessage)
					End If
				Next
		End Select
	End Sub

	Public Sub RemoveChannelsHandlers()
		For Each channel As IOsiChannel In OsiChannels
			RemoveChannelHandlers(channel)
		Next
	End Sub

	Public Sub AddChannelsHandlers()
		For Each channel As IOsiChannel In OsiChannels
			AddChannelHandlers(channel)
		Next
	End Sub

	''' <summary>
	''' These overloads limit the loop to one unique state; the parameterless ones cover every
	''' channel.
	''' </summary>
	Public Sub RemoveChannelsHandlers(ByVal unique As UniqueState)
		For Each channel As IOsiChannel In OsiChannels(unique)
			RemoveChannelHandlers(channel)
		Next
	End Sub

	Public Sub AddChannelsHandlers(ByVal unique As UniqueState)
		For Each channel As IOsiChannel In OsiChannels(unique)
			AddChannelHandlers(channel)
		Next
	End Sub

#End Region

End Class
End Namespace
