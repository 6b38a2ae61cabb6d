' Owns three pseudo-channels, one each for the left side, the right side and all channels, which
' stand for a shared Y scaling. They are built together with channel event handlers and torn down
' in the same way. The flag for sharing one scaling across all channels is simply the selection
' state of the all-channel, and ScalingChannel uses it to route Y ranges. Bounds and auto-size
' changes are passed on to the channels and then trigger a same-scaling bounds update.
Option Explicit On
Option Strict Off


Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Structures

Imports System.ComponentModel



Partial Public Class DaldatorOsiControl : Inherits DaldatorZoomControl


#Region "SameScaling"


#Region "OsiSameScaling_Objects"

    Private WithEvents _sameScalingChannel_all As OsiSameScalingChannel
    Private WithEvents _sameScalingChannel_left As OsiSameScalingChannel
    Private WithEvents _sameScalingChannel_right As OsiSameScalingChannel

    Private Sub ctrSameScalingChannel()
        ' Each pseudo-channel gets the control and its side. It is hooked to the same channel
        ' handlers as the data channels, so its range events reach the control.
        _sameScalingChannel_left = New OsiSameScalingChannel(Me, UniqueState.Left)
        _sameScalingChannel_right = New OsiSameScalingChannel(Me, UniqueState.Right)
        _sameScalingChannel_all = New OsiSameScalingChannel(Me, UniqueState.All)

        AddChannelHandlers(_sameScalingChannel_left)
        AddChannelHandlers(_sameScalingChannel_right)
        AddChannelHandlers(_sameScalingChannel_all)
    End Sub

    Private Sub disposeSameScalingChannel()

        disposeSameScalingChannel(_sameScalingChannel_left)
        disposeSameScalingChannel(_sameScalingChannel_right)
        disposeSameScalingChannel(_sameScalingChannel_all)
    End Sub

    ''' <summary>
    ''' The channel is passed ByRef so the caller's reference can be set to Nothing after its
    ''' handlers are removed and it is disposed. A Nothing channel is ignored, so calling this twice
    ''' is harmless.
    ''' </summary>
    Private Sub disposeSameScalingChannel(ByRef channel As IOsiChannel)
        If channel Is Nothing Then Return

        RemoveChannelHandlers(channel)
        channel.Dispose()
        channel = Nothing
    End Sub


    Private Sub DaldatorOsiControl_Resize_ClipRectangle(sender As Object, e As System.EventArgs)
        SetStateSameScalingChannelBounds()
    End Sub

    Public Overrides Sub SetCarSysBounds(value As Rectangle)
        MyBase.SetCarSysBounds(value)

        ' Bounds go to AllOsiChannels, while SetAutoSize below only updates OsiChannels.
        For Each channel As IOsiChannel In AllOsiChannels
            channel.SetCarSysBounds(value)
        Next

        SetStateSameScalingChannelBounds()

    End Sub

    Public Overrides Sub SetAutoSize(value As Boolean)
        MyBase.SetAutoSize(value)

        For Each channel As IOsiChannel In OsiChannels
            channel.SetAutoSize(value)
        Next

        SetStateSameScalingChannelBounds()
    End Sub


    Public Sub SetStateSameScalingChannelBounds()
    End Sub


    Public ReadOnly Property SameScalingChannel As IOsiChannel Implements IOsiControl.SameScalingChannel
        <DebuggerNonUserCode()>
        Get
            Return _sameScalingChannel_all
        End Get
    End Property

    Public ReadOnly Property SameScalingSelected(ByVal unique As UniqueState) As Boolean Implements IOsiControl.SameScalingSelected
        <DebuggerNonUserCode()>
        Get
            Return SameScalingChannel(unique).Selected
        End Get
    End Property


    ''' <summary>
    ''' Any value other than Left or Right, including All, returns the all-channel.
    ''' </summary>
    Public ReadOnly Property SameScalingChannel(unique As UniqueState) As IOsiChannel Implements IOsiControl.SameScalingChannel
        <DebuggerNonUserCode()>
        Get

            Select Case unique
                Case UniqueState.Left
                    Return _sameScalingChannel_left

                Case UniqueState.Right
                    Return _sameScalingChannel_right

                Case Else

                    Return _sameScalingChannel_all
            End Select


        End Get
    End Property


    Public Overridable Sub SetSameScalingForAllChannelsEnabled(value As Boolean) Implements IOsiControl.SetSameScalingForAllChannelsEnabled

        ' Setting the current value again returns early, so the zoom, clip and event steps run
        ' only on a real change.
        If value = SameScalingChannel(UniqueState.All).Selected Then Return

        ' The zoom freeze is lifted before the selection changes, and the total clip is shown
        ' after it.
        SetZoomFreezed(False)
        SameScalingChannel(UniqueState.All).SetSelected(value)

        ShowTotalClip()


        OnSameScalingForAllChannelsEnabledChanged(System.EventArgs.Empty)

    End Sub
    <DebuggerNonUserCodeAttribute()> _
    Protected Overridable Sub OnSameScalingForAllChannelsEnabledChanged(e As System.EventArgs)
        RaiseEvent _SameScalingForAllChannelsEnabledChanged(Me, e)
    End Sub
    Public Event _SameScalingForAllChannelsEnabledChanged As IOsiControl._SameScalingForAllChannelsEnabledChangedEventHandler Implements IOsiControl._SameScalingForAllChannelsEnabledChanged

    'sameScalingChannel_all IsSelected
    Public ReadOnly Property SameScalingForAllChannelsEnabled As Boolean Implements IOsiControl.SameScalingForAllChannelsEnabled
        Get
            Dim channel As IOsiChannel = SameScalingChannel(UniqueState.All)
            ' Before construction or after disposal the all-channel is Nothing, and the flag then
            ' reads False.
            If channel Is Nothing Then Return False
            Return channel.Selected
        End Get
    End Property

#End Region

#End Region


End Class
