Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms

Public Class OsiChannelAllCollection
    Inherits OsiChannelCollection

#Region "Private"

#Region "Fields"
    Private WithEvents _OsiControl_ctrl As Control
    Private WithEvents _OsiChannels As IOsiChannelCollection
#End Region

#End Region

#Region "Constructor"
    Public Sub New(ByVal osiChannels As IOsiChannelCollection)
        MyBase.New(Nothing)
        Me._OsiChannels = osiChannels
        ' osiChannels must not be Nothing; assigning this WithEvents field hooks the chart's
        ' ControlAdded and ControlRemoved handlers.
        Me._OsiControl_ctrl = osiChannels.OsiControl
    End Sub
#End Region

#Region "Methods"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If IsDisposed Then Return
        ' Setting the WithEvents fields to Nothing unhooks the handlers, so the chart no
        ' longer rebuilds a disposed collection. The list is then emptied, so the base disposes
        ' none of the chart's channels and shared-scaling channels listed here.
        _OsiControl_ctrl = Nothing
        _OsiChannels = Nothing
        Clear()
        MyBase.Dispose(disposing)
    End Sub

#Region "Privates"

#Region "Eventhandlers"
    ''' <summary>
    ''' Event, wenn ein Kontrol in einen Osichart eingefügt wird
    ''' </summary>
    Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlAdded
        SetStateUniqueChannels()
    End Sub

    ''' <summary>
    ''' Event, wenn ein Kontrol aus einen Osichart gelöscht wird
    ''' </summary>
    Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl_ctrl.ControlRemoved
        SetStateUniqueChannels()
    End Sub
#End Region

    ''' <summary>
    ''' Cleared first so each rebuild leaves no duplicates; header channels All then None always
    ''' come before the chart's channels.
    ''' </summary>
    Private Sub SetStateUniqueChannels()
        Clear()
        ' The cast throws if the chart control does not implement IOsiControl.
        With CType(_OsiControl_ctrl, IOsiControl)
            'Add Header-Channels sollten nur minimal einmal 
            'geführt werden., Same-Scaling
            Me.Add(.SameScalingChannel(Enums.UniqueState.All))
            Me.Add(.SameScalingChannel(Enums.UniqueState.None))
        End With

        Dim osiChannel As IOsiChannel
        For Each osiChannel In _OsiChannels
            Add(osiChannel)
        Next
    End Sub

#End Region
#End Region


End Class
