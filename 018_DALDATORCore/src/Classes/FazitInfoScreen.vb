' Builds an information screen that keeps the device manager it is given, hands the same instance
' to its tree view and redraws itself once at construction.
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

Namespace Classes
Partial Public Class FazitInfoScreen : Inherits TInfoScreen
    Friend WithEvents _deviceManager As IDeviceManager
    ''' <summary>
    ''' Enabled at construction, so it ticks every second from the moment the screen exists until it is disposed.
    ''' </summary>
    Private WithEvents _timer As New Timer() With {.Enabled = True, .Interval = 1000}
    Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New()
        InitializeComponent()
        Me._deviceManager = deviceManager
        ' The tree view receives the same device manager instance that the screen stores.
        Me._treeView.DeviceManager = deviceManager
        ' Refresh forces an immediate repaint once the tree view has its device manager.
        Me.Refresh()
    End Sub
    Public Sub setStateTreeView()

    End Sub
    Private Sub createNodes(deviceManager As IDeviceManager)


    End Sub
    Private Sub createNodes(ByVal sender As ITCollection)

    End Sub
    Private Function createNode(ByVal sender As IT) As TreeNode
        Return Nothing

    End Function
    Private Sub _timer_Tick(sender As Object, e As System.EventArgs) Handles _timer.Tick


    End Sub
End Class
End Namespace
