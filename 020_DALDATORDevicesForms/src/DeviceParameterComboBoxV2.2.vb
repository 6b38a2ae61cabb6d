' A parameter combo box that hands its presented object and parameter down to the inner
' DeviceParameterComboBox1 after the base sync. Its designer parts are built after the base setup.
Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterComboBoxV2

    Public Sub New()
    End Sub

    Public Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)
    End Sub

    Protected Overrides Sub ctr()
        MyBase.ctr()
        Me.InitializeComponent()
    End Sub

    Protected Overrides Sub SyncLabelsWithMyPresentedObject()
        MyBase.SyncLabelsWithMyPresentedObject()
        ' This guard covers sync calls made before InitializeComponent has created the inner combo
        ' box.
        If Me.DeviceParameterComboBox1 Is Nothing Then Exit Sub
        Me.DeviceParameterComboBox1.PresentedObject = Me._pres_objec
    End Sub
    Protected Overrides Sub SyncLabelsWithMyPresentedParameter()
        MyBase.SyncLabelsWithMyPresentedParameter()
        Me.DeviceParameterComboBox1.PresentedParameter = Me._pres_param
    End Sub
End Class
End Namespace
