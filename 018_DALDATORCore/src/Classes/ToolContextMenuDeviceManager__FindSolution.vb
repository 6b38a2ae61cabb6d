' Builds a context menu with three entries: a find-solution item, a separator and a refresh item.
' The two constructors differ only in the first item, which is either item-wide or tied to one
' notification.
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Friend Class ToolContextMenuDeviceManager__FindSolution
        Inherits ToolContextDeviceManager__core

        Public Sub New(ByVal T As IT)
            ' T must not be Nothing, because T.DeviceManager is read before anything else.
            MyBase.New(T.DeviceManager)
            Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__T(T))
            Me.Items.Add(New ToolStripSeparator())
            Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(T.DeviceManager))
        End Sub
        Public Sub New(ByVal T As IT, ByVal notify As IUserNotify)
            MyBase.New(T.DeviceManager)
            Me.Items.Add(New ToolMenuItemDeviceManager__FindSolution__Notify(T, notify))
            Me.Items.Add(New ToolStripSeparator())
            Me.Items.Add(New ToolMenuItemDeviceManager__Refresh(T.DeviceManager))
        End Sub
    End Class
End Namespace
