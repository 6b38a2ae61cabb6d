' Holds one placeholder channel and forwards channel events. EmptyChannel returns the same
' OsiEmptyChannel instance for every request after setting its unique state, so anyone holding it
' sees the state of the latest request. The On... handlers re-raise a channel's draw and X-range
' events as the control's own events, with the control as sender and the originating channel
' wrapped in AxisEventArgs.
Imports System.Windows.Forms
Namespace DALDATOR.Framework.Core.Classes
    Partial Public Class DaldatorOsiControl
        Private Sub ctrEmptyChannel()
            _EmptyChannel = New OsiEmptyChannel
        End Sub

        Public ReadOnly Property EmptyChannel(ByVal unique As Enums.UniqueState) As Core.INTERFACEs.IOsiChannel Implements Core.INTERFACEs.IOsiControl.EmptyChannel
            Get
                ' The shared instance is changed on every get, so two callers asking for different
                ' states receive one object with the last state set.
                _EmptyChannel.SetUnique(unique)
                Return _EmptyChannel
            End Get
        End Property

        Protected Friend Overridable Sub OnChannelDrawChannelBegin(ByVal sender As Object, ByVal e As System.EventArgs)
            ' sender must be an IZoomControl or DirectCast throws InvalidCastException. Draw
            ' events carry Axis.xy, while the range events below carry Axis.x.
            RaiseEvent _DrawChannelBegin(Me, New Core.EventArgs.AxisEventArgs(DirectCast(sender, Core.INTERFACEs.IZoomControl), Enums.Axis.xy))
        End Sub
        Public Event _DrawChannelBegin As Core.INTERFACEs.IOsiControl._DrawChannelBeginEventHandler Implements Core.INTERFACEs.IOsiControl._DrawChannelBegin

        Protected Friend Overridable Sub OnChannelDrawChannelEnd(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _DrawChannelEnd(Me, New Core.EventArgs.AxisEventArgs(DirectCast(sender, Core.INTERFACEs.IZoomControl), Enums.Axis.xy))
        End Sub
        Public Event _DrawChannelEnd As Core.INTERFACEs.IOsiControl._DrawChannelEndEventHandler Implements Core.INTERFACEs.IOsiControl._DrawChannelEnd

        Protected Friend Overridable Sub OnChannelRangeXsteppedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _RangeXsteppedChanged(Me, New Core.EventArgs.AxisEventArgs(DirectCast(sender, Core.INTERFACEs.IZoomControl), Enums.Axis.x))
        End Sub
        Public Event _RangeXsteppedChanged As Core.INTERFACEs.IOsiControl._RangeXsteppedChangedEventHandler Implements Core.INTERFACEs.IOsiControl._RangeXsteppedChanged

        Protected Friend Overridable Sub OnChannelRangeXcountedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            RaiseEvent _RangeXcountedChanged(Me, New Core.EventArgs.AxisEventArgs(DirectCast(sender, Core.INTERFACEs.IZoomControl), Enums.Axis.x))
        End Sub
        Public Event _RangeXcountedChanged As Core.INTERFACEs.IOsiControl._RangeXcountedChangedEventHandler Implements Core.INTERFACEs.IOsiControl._RangeXcountedChanged
    End Class
End Namespace
