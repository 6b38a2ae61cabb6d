' Keeps a filtered view of a source channel collection that holds only the channels whose Unique
' equals the state fixed at construction. The view is rebuilt from scratch whenever the source's
' control gains or loses a child control or raises _UniqueChanged, and it stays empty until the
' first of these events. The base gets no owner control, so rebuilding never moves channels
' between controls.
Option Strict On
Option Explicit On

Imports DALDATOR.Framework.Core.CONTROLs._BaseControl
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.EventArgs

Namespace DALDATOR.Framework.Core.Classes
    ''' <summary>
    ''' This class allows to get only the channel at the desired unique state of the parent control
    ''' </summary>
    Public Class OsiChannelUniqueCollection : Inherits OsiChannelCollection

        ''' <summary>
        ''' Holds the same object as the Control-typed field below, but typed as IOsiControl so it
        ''' can receive _UniqueChanged, while the other field receives ControlAdded and
        ''' ControlRemoved.
        ''' </summary>
        Private WithEvents _OsiControl As IOsiControl
        Private WithEvents _OsiControlc As Control
        Private WithEvents _OsiChannels As IOsiChannelCollection

        Public Sub New(ByVal osiChannels As IOsiChannelCollection, ByVal unique As Enums.UniqueState)
            MyBase.New(Nothing)

            Me._OsiChannels = osiChannels
            Me._Unique = unique
            Me._OsiControl = osiChannels.OsiControl
            ' The cast throws if the source's owner is not a Control.
            Me._OsiControlc = CType(Me._OsiControl, Control)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If Me.IsDisposed Then Return

            ' Clearing the WithEvents fields detaches all three handlers, and the list is then
            ' emptied, so the base disposes none of the channels the source collection owns.
            Me._OsiControl = Nothing
            Me._OsiControlc = Nothing
            Me._OsiChannels = Nothing
            Me.Clear()

            MyBase.Dispose(disposing)
        End Sub

        Private Sub _OsiControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControlc.ControlAdded
            SetStateUniqueChannels()
        End Sub

        Private Sub _OsiControl_ControlRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles _OsiControlc.ControlRemoved
            SetStateUniqueChannels()
        End Sub

        Private Sub _OsiControl__UniqueChanged(ByVal sender As Object, ByVal e As OsiChannelEventArgs) Handles _OsiControl._UniqueChanged
            SetStateUniqueChannels()
        End Sub

        Private Sub SetStateUniqueChannels()
            Clear()

            For Each osiChannel As IOsiChannel In Me._OsiChannels
                ' Matching channels are appended in source order, and the base insert skips one
                ' that is already present.
                If osiChannel.Unique = Me.Unique Then
                    MyBase.Add(osiChannel)
                End If
            Next

        End Sub

        Public ReadOnly Property Unique() As Enums.UniqueState
            Get
                Return Me._Unique
            End Get
        End Property
        ''' <summary>
        ''' Set only in the constructor, so the filter stays the same for the whole life of this
        ''' view.
        ''' </summary>
        Private _Unique As Enums.UniqueState

    End Class
End Namespace
