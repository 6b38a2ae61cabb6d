' Keeps a live subset of a parent channel collection that holds only its trend channels. The list
' is rebuilt from the parent when the collection is built and whenever a child control is added to
' or removed from the parent's host control, which it watches through a WithEvents field.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.EventArgs
Imports System.Threading.Thread

Namespace DALDATOR.Framework.Core.Classes

    '----------------------------------------------------------------------------------------------------
    Public Class TrendChannelCollection : Inherits OsiChannelCollection
        Implements ITrendChannelCollection

        Public Sub New(ByVal osiChannels As IOsiChannelCollection)
            MyBase.New(Nothing)
            Me._OsiChannels = osiChannels
            Me._OsiControl = osiChannels.OsiControl
            SetStateUniqueChannels()
        End Sub

        ''' <summary>
        ''' Skips repeated disposal. Setting the WithEvents fields to Nothing also detaches their
        ''' event handlers.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Exit Sub 'on vertical splitter issues
            Me._OsiControl = Nothing
            Me._OsiChannels = Nothing
            MyBase.Dispose(disposing)
        End Sub


        Private WithEvents _OsiControl As Control
        Private WithEvents _OsiChannels As IOsiChannelCollection


        Private Sub _OsiControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles _OsiControl.ControlAdded
            SetStateUniqueChannels()
        End Sub
        Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
        Handles _OsiControl.ControlRemoved
            SetStateUniqueChannels()
        End Sub

        ''' <summary>
        ''' Full rebuild: clears the list, then re-adds each channel implementing ITrendChannel in
        ''' the parent's order.
        ''' </summary>
        Private Sub SetStateUniqueChannels()
            Me.Clear()
            For Each channel As IOsiChannel In Me._OsiChannels
                If TypeOf channel Is ITrendChannel Then
                    Me.Add(channel)
                End If
            Next

        End Sub

    End Class

End Namespace
