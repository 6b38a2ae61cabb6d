' Keeps a filtered collection holding only the trend channels of another channel collection. The
' collection is rebuilt from scratch whenever a control is added to or removed from the host
' control. Both watched fields must be assigned before the first rebuild, because the rebuild
' enumerates the source.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Events
Imports DALDATOR.Core.EventArgs
Imports System.Windows.Forms

Public Class TrendChannelCollection : Inherits OsiChannelCollection : Implements ITrendChannelCollection

  Public Sub New(ByVal osiChannels As IOsiChannelCollection)
    MyBase.New(Nothing)
    _OsiChannels = osiChannels
    _OsiControl = DirectCast(osiChannels.OsiControl, Control)
    Call SetStateUniqueChannels()
  End Sub

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Returning early on a repeated call avoids clearing the fields and disposing the base twice.
    If IsDisposed Then Exit Sub
    _OsiControl = Nothing
    _OsiChannels = Nothing
    MyBase.Dispose(disposing)
  End Sub

  Private WithEvents _OsiControl As Control
  Private WithEvents _OsiChannels As IOsiChannelCollection

  Private Sub _OsiControl_ControlAdded(ByVal sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlAdded
    SetStateUniqueChannels()
  End Sub

  Private Sub _OsiControl_ControlRemoved(ByVal sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles _OsiControl.ControlRemoved
    SetStateUniqueChannels()
  End Sub

  Private Sub SetStateUniqueChannels()
    ' Clearing first drops channels that have left the source, and the new order follows the
    ' source's enumeration.
    Clear()
    Dim c As IOsiChannel
    For Each c In _OsiChannels
      If TypeOf c Is ITrendChannel Then Add(c)
    Next
  End Sub

End Class
