' Wraps an inner DeviceParameterComboBox1 in a DeviceParameterDisplay. Whenever the base class
' syncs its presented object or parameter, the override passes the same value on to the inner
' combo box, so both always show the same parameter.
Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterComboBoxV2
    Inherits DeviceParameterDisplay


    Sub New()
        MyBase.New()
    End Sub
    Sub New(ByVal padt As ParameterData)
        MyBase.new(padt)
    End Sub

    Protected Overrides Sub ctr()
        MyBase.ctr()

        Me.InitializeComponent()

    End Sub

    Protected Overrides Sub SyncLabelsWithMyPresentedObject()
        MyBase.SyncLabelsWithMyPresentedObject()

        ' Skipped when the inner combo box has not been created yet.
        If Me.DeviceParameterComboBox1 IsNot Nothing Then
            Me.DeviceParameterComboBox1.PresentedObject = Me._pres_objec
        End If
    End Sub

    Protected Overrides Sub SyncLabelsWithMyPresentedParameter()
        MyBase.SyncLabelsWithMyPresentedParameter()

        Me.DeviceParameterComboBox1.PresentedParameter = Me._pres_param

    End Sub
End Class
End Namespace
