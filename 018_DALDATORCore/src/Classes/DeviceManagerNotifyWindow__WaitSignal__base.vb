' Base for the wait-signal notify windows. The designer constructor only builds the layout, while
' the device-manager constructor also names the control after its runtime type, shows the
' loadingBar resource on a transparent picture box and applies the initial state.
#Region " Imports "
Imports System.Windows.Forms

Imports DALDATOR.Core.INTERFACEs
#End Region
Namespace Classes
Partial Class DeviceManagerNotifyWindow__WaitSignal__base
    Inherits DeviceManagerNotifyWindow__base
    Friend _tabControl As DeviceManagerTabControl
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal parent As Control, ByVal deviceManager__lng As IDeviceManager)
        MyBase.New(parent, deviceManager__lng)
        InitializeComponent()
        Me.Name = TypeName(Me)
        Me._pictureBox.BackColor = Color.Transparent
        Me._pictureBox.Image = My.Resources.loadingBar
        Me.setState()
    End Sub
    Public Overrides Sub OnShowing()
        MyBase.OnShowing()
    End Sub
    Public Overrides Sub OnHiding()
        MyBase.OnHiding()
    End Sub

End Class
End Namespace
