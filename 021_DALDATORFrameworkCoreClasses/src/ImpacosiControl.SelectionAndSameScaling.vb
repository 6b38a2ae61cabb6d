' Coordinates channel selection, the three same-scaling channels, language and bounds propagation,
' and the relaying of channel events for an oscilloscope-style zoom control. SelectChannel is the
' core path: it detaches channel handlers, asks listeners whether to proceed, marks exactly one
' member of a UniqueState group as selected, shows the result, raises the changed event and then
' restores the zoom window it captured. The Left, Right and All same-scaling channels are created
' together, each owned by this control, and torn down together. Channel-level draw, range and
' visibility notifications are re-raised as control-level events carrying this control as sender.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.WinForms.Classes
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes

   Partial Public Class ImpacosiControl
      Inherits DaldatorZoomControl
      Implements ICsharpOsiControl ' just for Intellisense 

      ''' <summary>
      ''' Does nothing when the control has no channel collection, the argument is Nothing, or the
      ''' channel is already selected. Otherwise the zoom ranges are captured first so they can be
      ''' restored at the end. This happens even if a Changing handler cancels, because the outer
      ''' Finally still runs after the Return.
      ''' </summary>
      Public Overridable Sub SelectChannel(ByVal value As IOsiChannel) Implements IOsiControl.SelectChannel

         ' The All group's same-scaling channel cannot be chosen this way. The exception names the
         ' method to call instead.
         If value Is SameScalingChannel(UniqueState.All) Then
            Throw New ExErrorProgramingException(New Exception("Use SetSameScalingForAllChannelsEnabled(bool) instead."))
         End If

         If _osiChannelCollection IsNot Nothing Then
            Dim channel As IOsiChannel = value
            If channel IsNot Nothing Then
               Dim unique As UniqueState = channel.Unique
               Dim previousChannel As IOsiChannel = SelectedChannel(UniqueState.All)
               ' Parsed as (previousChannel Is channel) = False, so selecting the current channel
               ' again changes nothing and raises no events.
               If previousChannel Is channel = False Then
                  Dim isZoomed As Boolean = Me.Zoomed()
                  ' When not zoomed, Nothing converts to a default RangeF. The check near the end
                  ' compares against New RangeF to decide whether anything needs restoring. IIf
                  ' evaluates both branches, so RangeXzoom is read either way.
                  Dim savedRangeXzoom As RangeF = CType(IIf(isZoomed, DirectCast(Me, IZoomControl).RangeXzoom, Nothing), RangeF)
                  Dim savedRangeYzoom As RangeF = CType(IIf(isZoomed, DirectCast(Me, IZoomControl).RangeYzoom, Nothing), RangeF)
                  Dim selectionChanged As Boolean = False
                  Dim selectionChangedXzoom As Boolean = False
                  Dim cancelled As Boolean = False
                  Try
                     Try
                        ' The total clip is shown only when switching to a different channel than
                        ' last time, and only while per-channel scaling is in effect.
                        If value Is _lastSelectedChannel = False AndAlso Me.SameScalingForAllChannelsEnabled() = False Then
                           ShowTotalClip()
                        End If

                        Try
                           ' The flag and the handler removal cover the whole selection step. The
                           ' Finally below resets the flag and re-attaches handlers on every exit,
                           ' including cancellation and exceptions.
                           _SelectingChannel = True ' include OSI Selecting ...
                           selectionChanged = True
                           RemoveChannelsHandlers(unique)
                           ' CBool(unique) is True for any non-zero UniqueState value. A True
                           ' result from the Changing notification aborts the switch before any
                           ' Selected flag is touched.
                           cancelled = OnSelectedChannelChanging(New SelectedChannelChangingEventArgs(previousChannel, channel, CBool(unique)))
                           If cancelled Then Return

                           ' Within the group, only the target ends up selected, whether it is the
                           ' group's same-scaling channel or an ordinary channel.
                           SameScalingChannel(unique).SetSelected(channel Is SameScalingChannel(unique))
                           For Each channelItem As IOsiChannel In OsiChannels(unique)
                              channelItem.SetSelected(channelItem Is channel)
                           Next
                           previousChannel = Nothing
                        Finally
                           _SelectingChannel = False
                           AddChannelsHandlers(unique)
                        End Try

                        If channel Is Nothing = False Then
                           ' With same-scaling selected, every channel of the group is made
                           ' visible under the selecting flag. Otherwise only the chosen channel
                           ' is shown. Either way, the channel must be a Control or the cast
                           ' throws.
                           If SameScalingSelected(unique) Then
                              Try
                                 _SelectingChannel = True
                                 SetChannelsVisible(unique, True)
                              Finally
                                 _SelectingChannel = False
                              End Try
                           Else
                              CType(channel, Control).Visible = True
                           End If
                        End If
                     Finally
                        ' The last-selected channel is updated and the changed event raised in
                        ' Finally, so listeners hear of the switch even when a selection step
                        ' throws, but not when a Changing handler cancelled.
                        If Not cancelled AndAlso _lastSelectedChannel Is channel = False Then
                           _lastSelectedChannel = channel
                           selectionChangedXzoom = True
                           OnSelectedChannelChanged(New SelectedChannelChangedEventArgs(channel))
                        End If

                        If Not cancelled AndAlso channel Is Nothing = False Then
                           CType(channel, Control).Visible = True ' control still hidden sometimes!
                        End If

                     End Try
                     ' This covers the case where the channel already equalled
                     ' _lastSelectedChannel, so the Finally raised nothing. Each completed,
                     ' non-cancelled call thus raises SelectedChannelChanged exactly once.
                     If selectionChangedXzoom = False Then OnSelectedChannelChanged(New SelectedChannelChangedEventArgs(channel))
                  Finally
                     If selectionChanged Then
                        'zoom toggeling => all Events updated:valueChanged - Digital/Analog
                        Dim emptyRangeF As RangeF = New RangeF
                        ' Restores only when both captured ranges differ from the default value,
                        ' i.e. normally only when the control was zoomed at the start.
                        If savedRangeXzoom <> emptyRangeF AndAlso savedRangeYzoom <> emptyRangeF Then
                           ' The saved ranges are first applied shifted by Shift(-1), then shifted
                           ' back by Shift(+1) and applied again. The final X and Y zoom ranges
                           ' therefore equal those captured before selection, after passing
                           ' through different values.
                           savedRangeXzoom = savedRangeXzoom.Shift(-1)
                           savedRangeYzoom = savedRangeYzoom.Shift(-1)
                           DirectCast(Me, IZoomControl).SetRangeXzoom(savedRangeXzoom)
                           DirectCast(Me, IZoomControl).SetRangeYzoom(savedRangeYzoom)
                           savedRangeXzoom = savedRangeXzoom.Shift(+1)
                           savedRangeYzoom = savedRangeYzoom.Shift(+1)
                           DirectCast(Me, IZoomControl).SetRangeXzoom(savedRangeXzoom)
                           DirectCast(Me, IZoomControl).SetRangeYzoom(savedRangeYzoom)
                        End If

                     End If
                  End Try
               End If
            End If
         End If
      End Sub

      ''' <summary>
      ''' True only while SelectChannel is inside its selection or group-visibility steps. Handlers
      ''' can check it to tell selection-driven changes from others.
      ''' </summary>
      Public ReadOnly Property SelectingChannel As Boolean Implements IOsiControl.SelectingChannel
         <DebuggerNonUserCode>
         Get
            Return _SelectingChannel
         End Get
      End Property

      ''' <summary>
      ''' Builds the collection returned by AllOsiChannels from the current OsiChannels.
      ''' </summary>
      Private Sub ctrAllChannels()
         _OsiChannelAllCollection = New OsiChannelAllCollection(OsiChannels)
      End Sub

      Public ReadOnly Property AllOsiChannels As IOsiChannelCollection Implements IOsiControl.AllOsiChannels
         <DebuggerNonUserCode>
         Get
            Return _OsiChannelAllCollection
         End Get
      End Property

      ''' <summary>
      ''' Every ordinary channel and all three same-scaling channels receive the new language. Each
      ''' must implement ILanguageProperty, or the cast throws.
      ''' </summary>
      Private Sub DaldatorOsiControl__LanguageChanged(sender As Object, e As LanguageChangedEventArgs) Handles Me._LanguageChanged

         For Each channelItem As IOsiChannel In OsiChannels
            DirectCast(channelItem, ILanguageProperty).SetLanguage(e.Language)
         Next

         DirectCast(SameScalingChannel(UniqueState.Right), ILanguageProperty).SetLanguage(e.Language)
         DirectCast(SameScalingChannel(UniqueState.Left), ILanguageProperty).SetLanguage(e.Language)
         DirectCast(SameScalingChannel(UniqueState.All), ILanguageProperty).SetLanguage(e.Language)
      End Sub

#Region "SameScalingChannel"

      ''' <summary>
      ''' One same-scaling channel per UniqueState group. SameScalingChannel(unique) maps each group
      ''' to its field.
      ''' </summary>
      Private WithEvents _sameScalingChannel_all As OsiSameScalingChannel
      Private WithEvents _sameScalingChannel_left As OsiSameScalingChannel
      Private WithEvents _sameScalingChannel_right As OsiSameScalingChannel

      ''' <summary>
      ''' Each same-scaling channel is built with this control as its owner and its group. Handlers
      ''' are attached as for ordinary channels.
      ''' </summary>
      Private Sub ctrSameScalingChannel()
         _sameScalingChannel_left = New OsiSameScalingChannel(Me, UniqueState.Left)
         _sameScalingChannel_right = New OsiSameScalingChannel(Me, UniqueState.Right)
         _sameScalingChannel_all = New OsiSameScalingChannel(Me, UniqueState.All)

         AddChannelHandlers(_sameScalingChannel_left)
         AddChannelHandlers(_sameScalingChannel_right)
         AddChannelHandlers(_sameScalingChannel_all)
      End Sub

      ''' <summary>
      ''' A local IOsiChannel variable carries each field through the ByRef overload. The result,
      ''' Nothing after disposal, is written back. Under Option Strict this avoids a narrowing
      ''' copy-back.
      ''' </summary>
      Private Sub disposeSameScalingChannel()
         Dim channel As IOsiChannel = _sameScalingChannel_left
         disposeSameScalingChannel(channel)
         _sameScalingChannel_left = DirectCast(channel, OsiSameScalingChannel)
         channel = _sameScalingChannel_right
         disposeSameScalingChannel(channel)
         _sameScalingChannel_right = DirectCast(channel, OsiSameScalingChannel)
         channel = _sameScalingChannel_all
         disposeSameScalingChannel(channel)
         _sameScalingChannel_all = DirectCast(channel, OsiSameScalingChannel)
      End Sub

      ''' <summary>
      ''' Handlers are removed before Dispose. The reference is then cleared, so a later call finds
      ''' Nothing and does nothing.
      ''' </summary>
      Private Sub disposeSameScalingChannel(ByRef channel As IOsiChannel)
         If channel Is Nothing = False Then
            RemoveChannelHandlers(channel)
            CType(channel, IDisposable).Dispose()
            channel = Nothing
         End If
      End Sub

      Private Sub DaldatorOsiControl_Resize_ClipRectangle(sender As Object, e As System.EventArgs)
         SetStateSameScalingChannelBounds()
      End Sub

      ''' <summary>
      ''' Bounds go to the base control and to every channel in AllOsiChannels.
      ''' </summary>
      Public Overrides Sub SetCarSysBounds(value As Rectangle)
         MyBase.SetCarSysBounds(value)
         For Each channelItem As IOsiChannel In AllOsiChannels
            DirectCast(channelItem, ICarSystem).SetCarSysBounds(value)
         Next
         SetStateSameScalingChannelBounds()
      End Sub

      ''' <summary>
      ''' Unlike SetCarSysBounds, this iterates OsiChannels rather than AllOsiChannels.
      ''' </summary>
      Public Overrides Sub SetAutoSize(value As Boolean)
         MyBase.SetAutoSize(value)
         For Each channelItem As IOsiChannel In OsiChannels
            DirectCast(channelItem, ICarSystem).SetAutoSize(value)
         Next
         SetStateSameScalingChannelBounds()
      End Sub

      Public Sub SetStateSameScalingChannelBounds()
      End Sub

      ''' <summary>
      ''' The parameterless form always yields the All group's channel.
      ''' </summary>
      Public ReadOnly Property SameScalingChannel As IOsiChannel Implements IOsiControl.SameScalingChannel
         <DebuggerNonUserCode>
         Get
            Return _sameScalingChannel_all 'All
         End Get
      End Property

      Public ReadOnly Property SameScalingSelected(ByVal unique As UniqueState) As Boolean Implements IOsiControl.SameScalingSelected
         <DebuggerNonUserCode>
         Get
            Return SameScalingChannel(unique).Selected
         End Get
      End Property
      ''' <summary>
      ''' Left and Right map to their own fields. Any other UniqueState value falls through to the
      ''' All channel.
      ''' </summary>
      Public ReadOnly Property SameScalingChannel(ByVal unique As UniqueState) As IOsiChannel Implements IOsiControl.SameScalingChannel
         <DebuggerNonUserCode>
         Get
            Select Case unique
               Case UniqueState.Left
                  Return _sameScalingChannel_left

               Case UniqueState.Right
                  Return _sameScalingChannel_right

               Case Else
                  Return Me.SameScalingChannel

            End Select
         End Get
      End Property


      ''' <summary>
      ''' A double-click resets to the total clip and repaints before the base class handles the
      ''' event.
      ''' </summary>
      Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
         ShowTotalClip()
         Me.Refresh()
         MyBase.OnMouseDoubleClick(e)
      End Sub

#End Region

#Region "SelectedChannelFocused"

      ''' <summary>
      ''' Returns True only when the value changed. In that case, zoom freezing is switched off
      ''' first and then the changed event is raised. Passing the current value has no side effects.
      ''' </summary>
      Public Overridable Function SetSelectedChannelFocused(ByVal value As Boolean) As Boolean Implements IOsiControl.SetSelectedChannelFocused
         If _selectedChannelFocused = value Then

            Return False

         Else
            SetZoomFreezed(False)
            _selectedChannelFocused = value
            OnSelectedChannelFocusedChanged(System.EventArgs.Empty)

            Return True

         End If

      End Function

      ''' <summary>
      ''' If the group's same-scaling channel is selected and the group has channels, the group's
      ''' first channel is selected instead. For example, Left with three channels selects
      ''' OsiChannel(Left, 0), and SelectChannel then clears the same-scaling flag.
      ''' </summary>
      Private Sub deselectSameScaling(ByVal unique As UniqueState)
         If SameScalingSelected(unique) AndAlso OsiChannelCount(unique) > 0 Then
            SelectChannel(OsiChannel(unique, 0))
         End If
      End Sub

      Public ReadOnly Property SelectedChannelFocused() As Boolean Implements IOsiControl.SelectedChannelFocused
         <DebuggerNonUserCode>
         Get
            Return _selectedChannelFocused
         End Get
      End Property

      Protected Overridable Sub OnSelectedChannelFocusedChanged(ByVal e As System.EventArgs)
         RaiseEvent _SelectedChannelFocusedChanged(Me, e)
      End Sub

      Public Event _SelectedChannelFocusedChanged As IOsiControl._SelectedChannelFocusedChangedEventHandler Implements IOsiControl._SelectedChannelFocusedChanged

#End Region


#Region "ChannelCreationTempate"

      ''' <summary>
      ''' Only the reference is stored; no event is raised.
      ''' </summary>
      Public Sub SetOsiChannelTemplate(ByVal value As IOsiChannel) Implements IOsiControl.SetOsiChannelTemplate
         If Not _OsiChannelTemplate Is value Then
            _OsiChannelTemplate = value

         End If
      End Sub

      ''' <summary>
      ''' With a template set, a new instance of the template's runtime type is created through its
      ''' public parameterless constructor. The template's own property values are not carried over.
      ''' </summary>
      Protected Overridable Function CreateOsiChannel() As IOsiChannel Implements IOsiControl.CreateOsiChannel

         If Me.OsiChannelTemplate Is Nothing Then
            Return New OsiChannel()
         Else
            Return CType(Activator.CreateInstance(Me.OsiChannelTemplate.GetType), IOsiChannel)
         End If

      End Function

      Public ReadOnly Property OsiChannelTemplate As IOsiChannel Implements IOsiControl.OsiChannelTemplate
         Get
            Return _OsiChannelTemplate
         End Get
      End Property
#End Region

#Region "Events"

      ''' <summary>
      ''' Draw begin and end are re-raised as Y-axis AxisEventArgs wrapping the sending channel. The
      ''' sender must implement IZoomControl.
      ''' </summary>
      Protected Friend Overridable Sub OnChannelDrawChannelBegin(sender As Object, e As System.EventArgs)
         RaiseEvent _DrawChannelBegin(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.Y))
      End Sub

      Public Event _DrawChannelBegin As IOsiControl._DrawChannelBeginEventHandler Implements IOsiControl._DrawChannelBegin

      Protected Friend Overridable Sub OnChannelDrawChannelEnd(sender As Object, e As System.EventArgs)
         RaiseEvent _DrawChannelEnd(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.Y))
      End Sub

      Public Event _DrawChannelEnd As IOsiControl._DrawChannelEndEventHandler Implements IOsiControl._DrawChannelEnd

      ''' <summary>
      ''' The X-range notifications are relayed the same way, but tagged with the X axis.
      ''' </summary>
      Protected Friend Overridable Sub OnChannelRangeXsteppedChanged(sender As Object, e As System.EventArgs)

         RaiseEvent _RangeXsteppedChanged(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.X))
      End Sub

      Public Event _RangeXsteppedChanged As IOsiControl._RangeXsteppedChangedEventHandler Implements IOsiControl._RangeXsteppedChanged

      Protected Friend Overridable Sub OnChannelRangeXcountedChanged(sender As Object, e As System.EventArgs)

         RaiseEvent _RangeXcountedChanged(Me, New AxisEventArgs(CType(sender, IZoomControl), Axis.X))
      End Sub

      Public Event _RangeXcountedChanged As IOsiControl._RangeXcountedChangedEventHandler Implements IOsiControl._RangeXcountedChanged

      ''' <summary>
      ''' A sender that is not an IOsiChannel still raises the event, with Nothing as the channel.
      ''' </summary>
      Protected Friend Overridable Sub OnChannelVisibleChanged(sender As Object, e As System.EventArgs)
         If TypeOf (sender) Is IOsiChannel Then
            RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(CType(sender, IOsiChannel)))
         Else
            RaiseEvent _ChannelVisibleChanged(Me, New OsiChannelEventArgs(Nothing))
         End If
      End Sub

#End Region

   End Class

End Namespace
