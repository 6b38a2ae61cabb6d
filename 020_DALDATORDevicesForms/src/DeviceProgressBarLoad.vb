' Progress bar whose visibility is taken directly from the inherited IsVisible4Load value; both
' constructors defer to the base.
Namespace DALDATOR.Devices.Forms
Public Class DeviceProgressBarLoad : Inherits DeviceProgressBar
    Public Sub New()
    End Sub
    Public Sub New(ByVal py As Py)
        MyBase.New(py)
    End Sub

    Protected Overrides ReadOnly Property IsVisible() As Boolean
        Get
            Return IsVisible4Load
        End Get
    End Property

End Class
End Namespace
