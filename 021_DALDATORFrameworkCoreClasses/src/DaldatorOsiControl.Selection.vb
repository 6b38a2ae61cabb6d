Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums


Namespace DALDATOR.Framework.Core.Classes
Partial Public Class DaldatorOsiControl

#Region " ON EVENT Methods "

#Region " DIRECT Events "

	''' <summary>
	''' SelectedChannelChanged
	''' </summary>
	Public Event _SelectedChannelChanged As INTERFACEs.IOsiControl._SelectedChannelChangedEventHandler Implements INTERFACEs.IOsiControl._SelectedChannelChanged
	''' <summary>
	''' SelectedChannelChanging
	''' </summary>
	Public Event _SelectedChannelChanging As INTERFACEs.IOsiControl._SelectedChannelChangingEventHandler Implements INTERFACEs.IOsiControl._SelectedChannelChanging

	''' <summary>
	''' Raises the control SelectedChannelChanging event.
	''' </summary>
	<DebuggerNonUserCode()> Protected Overridable Function OnSelectedChannelChanging(ByVal e As EventArgs.SelectedChannelChangingEventArgs) As Boolean
		' True means a handler set Cancel.
		RaiseEvent _SelectedChannelChanging(Me, e)
		Return e.Cancel
	End Function
	''' <summary>
	''' Raises the control SelectedChannelChanged event.
	''' </summary>
	<DebuggerNonUserCode()> Protected Overridable Sub OnSelectedChannelChanged(ByVal e As EventArgs.SelectedChannelChangedEventArgs)
		RaiseEvent _SelectedChannelChanged(Me, e)
	End Sub
	Private _lastSelectedChannel As IOsiChannel
#End Region

#Region " ON PROPERTY Channel SELECTED "
	''' <summary>
	''' Gets the !!! VISBLE channel.
	''' <para>You can set this property only to channels of the same unique state, otherwise [ExWrongUniqueStateChannelException] is thrown when setting.</para>
	''' <see cref="INTERFACEs.IOsiChannel.Unique"/>
	''' </summary>
	''' <returns>The last set [DALDATORCarSystemControlChannel].</returns>
	''' <remarks>
	''' Only the channel of [Unique = ChannelUnique.Different] can have [DALDATORCarSystemControlChannel.Selected = True].
	''' </remarks>
	Public ReadOnly Property SelectedChannel() As IOsiChannel Implements INTERFACEs.IOsiControl.SelectedChannel
		<DebuggerNonUserCode()> Get
			' Returns the channel last set by SelectChannel.
			Return SelectedChannel(UniqueState.Different)
		End Get
	End Property
	''' <summary>
	''' Gets the !!! VISBLE channel for specific unique state.
	''' <para>You can set this property only to channels of the same unique state, otherwise [ExWrongUniqueStateChannelException] is thrown when setting.</para>
	''' <see cref="INTERFACEs.IOsiChannel.Unique"/>
	''' </summary>
	''' <returns>The last set [DALDATORCarSystemControlChannel].</returns>
	''' <remarks>
	''' Only the channel of [Unique = ChannelUnique.Different] can have [DALDATORCarSystemControlChannel.Selected = True].
	''' </remarks>
	Public ReadOnly Property SelectedChannel(ByVal unique As UniqueState) As IOsiChannel Implements INTERFACEs.IOsiControl.SelectedChannel
		<DebuggerNonUserCode()> Get
			Select Case unique

				Case UniqueState.Different
					' The Different state is not searched; the cached last selection is returned.
					Return _lastSelectedChannel

				Case Else
					Dim selChannel As IOsiChannel = Nothing
					Dim channels As IOsiChannelCollection
					If _osiChannelCollection Is Nothing Then Return Nothing
					' The same-scaling channel is checked first, and when selected it wins over
					' the individual channels.
					If SameScalingChannel(unique) Is Nothing Then Return Nothing
					If SameScalingChannel(unique).Selected Then Return SameScalingChannel(unique)
					channels = OsiChannels(unique)

					For Each channel As IOsiChannel In channels
						If channel.Selected Then

							selChannel = channel
							Exit For

						End If
					Next

					channels = Nothing

					' Nothing when no channel of this state is selected.
					Return selChannel
			End Select
		End Get
	End Property

	''' <summary>
	''' Gets whether a channel is being selected.
	''' </summary>
	Public ReadOnly Property SelectingChannel() As Boolean
		<DebuggerNonUserCode()> Get
			Return _SelectingChannel
		End Get
	End Property

	''' <summary>
	''' Sets the [Selected] property of the specified channel to [True].
	''' <para></para>
	''' <para>The selected channel means that it is visible, enabled, focused, beckground color changed, unique = True. And it will be shown [Always to the front].</para>
	''' <para>The [Selected] property can be set only to channels of the same unique state, otherwise [ExWrongUniqueStateChannelException] is thrown when setting.</para>
	''' <see cref="INTERFACEs.IOsiChannel.Unique"/>
	''' <para></para>
	''' <para>All channels of Unique = ChannelUnique.Same and Unique = ChannelUnique.Different will be set invisible, disabled and unfocused but not if 'SetSameScalingForAllChannelsEnabled = True'.</para>
	''' <para>The channel is not set visible, enabled and focused, its color save to ChannelState.</para>
	''' <para>If this channel already is selected, nothing occur. If it is not set, the ChannelDeselecting and the ChannelDeselected events are called.</para>
	''' </summary>
	''' <remarks>
	''' Only channel of [Unique = ChannelUnique.Different] can have
	''' [DALDATORCarSystemControlChannel.Selected = True].
	''' </remarks>
	Public Overridable Sub SelectChannel(ByVal value As IOsiChannel) Implements INTERFACEs.IOsiControl.SelectChannel
		Dim lastZoomRangeX As RangeF = Nothing
		Dim lastZoomRangeY As RangeF = Nothing
		Dim selectedChanged As Boolean

		' The Different-state same-scaling channel cannot be selected here and throws.
		If value Is SameScalingChannel(UniqueState.Different) Then Throw New ExErrorProgramingException(New Exception("Use SetSameScalingForAllChannelsEnabled(bool) instead."))
		If _osiChannelCollection Is Nothing Then Exit Sub

		Dim cnlLast As IOsiChannel
		Dim ch As IOsiChannel : ch = value : If ch Is Nothing Then Exit Sub
		Dim unique As UniqueState = ch.Unique
		Dim DeselectingSelectedChannel As Boolean
		Dim cancelled As Boolean

		cnlLast = SelectedChannel(UniqueState.Different)
		' Selecting the current channel again does nothing and raises no events.
		If cnlLast Is ch Then Exit Sub

		#Region " Workaround: Backup scaling, zoom "
		'// 1 Save the zoom
		'// 2.1 Deselect the zoomed channel
		'// 2.2 Restore the zoom
		'// Fixed bug ThumbsZoomCursor 

		Dim isZoomed As Boolean = Me.Zoomed
		' Zoom is captured before ShowTotalClip resets the view and is restored in the outer
		' Finally.
		lastZoomRangeX = DirectCast(IIf(isZoomed, DirectCast(Me, IZoomControl).RangeXzoom, Nothing), RangeF)
		lastZoomRangeY = DirectCast(IIf(isZoomed, DirectCast(Me, IZoomControl).RangeYzoom, Nothing), RangeF)
		#End Region

		Try
			Try
				' The full view is shown only when the channel changes and scaling is per channel.
				If value IsNot _lastSelectedChannel AndAlso Me.SameScalingForAllChannelsEnabled = False Then ShowTotalClip()
				Try
					' Handlers stay detached while selection flags change and are reattached in
					' Finally, even if a Changing handler throws.
					_SelectingChannel = True
					DeselectingSelectedChannel = True

					RemoveChannelsHandlers(unique)
					cancelled = Me.OnSelectedChannelChanging(New EventArgs.SelectedChannelChangingEventArgs(cnlLast, ch, CBool(unique)))
					If cancelled Then Return
					' Afterwards exactly one of the same-scaling channel or ch is selected in this
					' state.
					SameScalingChannel(unique).SetSelected(ch Is SameScalingChannel(unique))

					For Each c As IOsiChannel In Me.OsiChannels(unique)
						c.SetSelected(c Is ch)
					Next
					cnlLast = Nothing

				Finally

					_SelectingChannel = False
					AddChannelsHandlers(unique)

				End Try

				If ch IsNot Nothing Then

					If SameScalingSelected(unique) Then
						'#NOTE: when the 'SameScalingChannel(unique)' is selected, then all channels must be visible.
						Try
							_SelectingChannel = True
							SetChannelsVisible(unique, True)
						Finally
							_SelectingChannel = False
						End Try

					Else
						DirectCast(ch, Control).Visible = True
					End If

				End If
			Finally
				' Changed is raised and the cache updated even when an earlier step threw, but not
				' when a Changing handler cancelled.
				If Not cancelled AndAlso _lastSelectedChannel IsNot ch Then
					_lastSelectedChannel = ch
					selectedChanged = True
					Me.OnSelectedChannelChanged(New EventArgs.SelectedChannelChangedEventArgs(ch))
				End If
				' ch is made visible even on failure.
				If Not cancelled AndAlso ch IsNot Nothing Then DirectCast(ch, Control).Visible = True
			End Try

			' Also raised when _lastSelectedChannel already equaled ch, so every call past the
			' early exit raises Changed.
			If selectedChanged = False Then
				Me.OnSelectedChannelChanged(New EventArgs.SelectedChannelChangedEventArgs(ch))
			End If
		Finally
			#Region " Workaround: Restore scaling, zoom "
			'// 4 Restore the zoom. 
			If DeselectingSelectedChannel AndAlso lastZoomRangeX <> Nothing AndAlso lastZoomRangeY <> Nothing Then
				' DeselectingSelectedChannel is set only once the inner block started, so an
				' exception from ShowTotalClip skips the restore.
				lastZoomRangeX = lastZoomRangeX.Shift(-1)
				lastZoomRangeY = lastZoomRangeY.Shift(-1)

				' The zoom is set first to a range shifted by -1 and then to the saved range, so
				' the final set differs from the one before it.
				DirectCast(Me, IZoomControl).SetRangeXzoom(lastZoomRangeX)
				DirectCast(Me, IZoomControl).SetRangeYzoom(lastZoomRangeY)

				lastZoomRangeX = lastZoomRangeX.Shift(1)
				lastZoomRangeY = lastZoomRangeY.Shift(1)

				DirectCast(Me, IZoomControl).SetRangeXzoom(lastZoomRangeX)
				DirectCast(Me, IZoomControl).SetRangeYzoom(lastZoomRangeY)
			End If
			#End Region
		End Try
	End Sub

#End Region

#End Region

End Class
End Namespace
