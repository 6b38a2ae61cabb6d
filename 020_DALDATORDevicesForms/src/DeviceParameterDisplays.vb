' Hosts DeviceParameterDisplay controls, passing a fresh one to the base container, on a white
' background.
Imports DALDATOR.Devices.Forms.Interfaces
Namespace DALDATOR.Devices.Forms
<System.ComponentModel.ToolboxItem(False)>
Public Class DeviceParameterDisplays

    Inherits DeviceContainerDAQ
#Region "CTR"
    Public Sub New()
        Me.New(Nothing)
    End Sub
    Public Sub New(py As Py)
        MyBase.New(py, New DeviceParameterDisplay)
    End Sub

    Protected Overrides Sub ctr()
        MyBase.ctr()
        BackColor = Color.White
        ' New controls are placed in a grid.
        InsertControlMode = Forms.Settings.DeviceContainerHostInsertControlMode.Grid
    End Sub


#End Region

End Class

End Namespace
