' Keeps a derived list of channels that is rebuilt each time the source collection's control gains
' or loses a child control, and it stays empty until the first such event. Each rebuild lists the
' control's same-scaling channel for UniqueState.All, then the one for UniqueState.No, then the
' source channels in their order. The base gets no owner control, so adding or removing here never
' moves a channel between controls.
Option Strict On
Option Explicit On

Imports DALDATOR.Framework.Core.CONTROLs._BaseControl
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' This class allows to get all channels unique and the same scaling(!unique)
    ''' </summary>
    Public Class OsiChannelAllCollection : Inherits OsiChannelCollection

        Private WithEvents _OsiControl_ctrl As Control
        Private WithEvents _OsiChannels As IOsiChannelCollection

        Public Sub New(ByVal osiChannels As IOsiChannelCollection)
            MyBase.New(Nothing)

            Me._OsiChannels = osiChannels
            ' Assigning the WithEvents field subscribes the two handlers below, and the cast
            ' throws if the source's owner is not a Control.
            Me._OsiControl_ctrl = CType(Me._OsiChannels.OsiControl, Control)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Return

            Me._OsiControl_ctrl = Nothing
            Me._OsiChannels = Nothing
            ' Emptied first, so the base disposes none of the channels the control owns.
            Me.Clear()

            MyBase.Dispose(disposing)
        End Sub

        Private Sub _OsiControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlAdded
            SetStateUniqueChannels()
        End Sub

        Private Sub _OsiControl_ControlRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlRemoved
            SetStateUniqueChannels()
        End Sub

        Private Sub SetStateUniqueChannels()
            MyBase.Clear()

            With CType(Me._OsiControl_ctrl, IOsiControl)

                MyBase.Add(.SameScalingChannel(Enums.UniqueState.All))

                MyBase.Add(.SameScalingChannel(Enums.UniqueState.No))

            End With

            Dim osiChannel As IOsiChannel
            ' The base skips an item already present when appending, so a same-scaling channel
            ' that is also in the source appears once, in its earlier slot.
            For Each osiChannel In Me._OsiChannels
                MyBase.Add(osiChannel)
            Next

        End Sub

    End Class


End Namespace
