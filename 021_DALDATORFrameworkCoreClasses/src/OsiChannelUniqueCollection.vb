' Keeps two derived channel lists in step with a source channel collection and its control. The
' first holds the AUTO and HIGH same-scaling channels followed by every source channel. The second
' holds only the source channels whose Unique matches a fixed state. Each list is rebuilt from
' scratch whenever a child control is added to or removed from the control, and the filtered one
' is also rebuilt when a channel's Unique changes. Neither constructor fills its list, so it stays
' empty until the first such event.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes

    Public Class OsiChannelAllCollection
        Inherits OsiChannelCollection

#Region "      EventHandling"

        ''' <summary>
        ''' Held as a Control only to receive ControlAdded and ControlRemoved; it is the same object
        ''' as the source collection's OsiControl.
        ''' </summary>
        Private WithEvents _OsiControl_ctrl As Control
        Private WithEvents _OsiChannels As IOsiChannelCollection

#End Region

#Region " Constructors"

        Public Sub New(ByVal osiChannels As IOsiChannelCollection)
            MyBase.New(Nothing)

            Me._OsiChannels = osiChannels
            ' The source's OsiControl must be a Control, or the DirectCast throws
            ' InvalidCastException.
            Me._OsiControl_ctrl = DirectCast(osiChannels.OsiControl, Control)
        End Sub
#End Region

#Region " Eventhandler-Methods"

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Exit Sub
            ' Clearing the WithEvents fields detaches their handlers, so no rebuild can run during
            ' or after disposal.
            Me._OsiControl_ctrl = Nothing
            Me._OsiChannels = Nothing
            ' Emptied first, so the base disposes none of the channels the control owns.
            Me.Clear()

            MyBase.Dispose(disposing)

        End Sub

        Private Sub _OsiControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles _OsiControl_ctrl.ControlAdded

            Me.SetStateUniqueChannels()

        End Sub

        Private Sub _OsiControl_ControlRemoved(sender As Object, e As ControlEventArgs) Handles _OsiControl_ctrl.ControlRemoved

            Me.SetStateUniqueChannels()

        End Sub

        Private Sub SetStateUniqueChannels()

            ' The list order is always AUTO same-scaling, HIGH same-scaling, then source order;
            ' for example, sources A and B give [AUTO, HIGH, A, B].
            MyBase.Clear()

            With DirectCast(Me._OsiControl_ctrl, IOsiControl)
                Me.Add(.SameScalingChannel(Enums.UniqueState.AUTO))
                Me.Add(.SameScalingChannel(Enums.UniqueState.HIGH))
            End With

            For Each channel As IOsiChannel In Me._OsiChannels
                Me.Add(channel)
            Next
        End Sub

#End Region

    End Class

    Public Class OsiChannelUniqueCollection
        Inherits OsiChannelCollection

#Region "      EventHandling"

        Private WithEvents _OsiControl As IOsiControl
        Private WithEvents _OsiControlc As Control
        Private WithEvents _OsiChannels As IOsiChannelCollection

#End Region

#Region " Accessors"

        ''' <summary>
        ''' Set once through its backing field in the constructor and used as the filter on every
        ''' rebuild.
        ''' </summary>
        Public ReadOnly Property Unique As Enums.UniqueState

#End Region

#Region " Constructors"

        Public Sub New(ByVal osiChannels As IOsiChannelCollection, ByVal unique As Enums.UniqueState)
            MyBase.New(Nothing)

            Me._OsiChannels = osiChannels
            Me._Unique = unique

            Me._OsiControl = osiChannels.OsiControl
            ' Both views of the control are kept: IOsiControl for _UniqueChanged and Control for
            ' ControlAdded and ControlRemoved; the cast throws if the control is not a Control.
            Me._OsiControlc = DirectCast(Me._OsiControl, Control)
        End Sub
#End Region

#Region " Eventhandler-Methods"

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Exit Sub
            Me._OsiControl = Nothing
            Me._OsiControlc = Nothing
            Me._OsiChannels = Nothing
            ' Emptied first, so the base disposes none of the channels the source collection owns.
            Me.Clear()

            MyBase.Dispose(disposing)

        End Sub

        Private Sub _OsiControl_ControlAdded(sender As Object, e As ControlEventArgs) Handles _OsiControlc.ControlAdded

            Me.SetStateUniqueChannels()

        End Sub

        Private Sub _OsiControl_ControlRemoved(sender As Object, e As ControlEventArgs) Handles _OsiControlc.ControlRemoved

            Me.SetStateUniqueChannels()

        End Sub

        ''' <summary>
        ''' A channel moving between Unique groups changes membership without adding or removing a
        ''' control, so this event must also trigger a rebuild.
        ''' </summary>
        Private Sub _OsiControl__UniqueChanged(sender As Object, e As EventArgs.OsiChannelEventArgs) Handles _OsiControl._UniqueChanged

            Me.SetStateUniqueChannels()

        End Sub

        Private Sub SetStateUniqueChannels()

            MyBase.Clear()

            For Each channel As IOsiChannel In Me._OsiChannels

                ' For example, with Unique = HIGH and source channels A(LOW), B(HIGH) and C(HIGH),
                ' the list becomes [B, C] in source order.
                If channel.Unique = Me.Unique Then
                    Me.Add(channel)
                End If


            Next

        End Sub

#End Region

    End Class
End Namespace
