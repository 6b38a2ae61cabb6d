' A progress bar variant whose visibility comes from IsVisible4Pyr and whose secondary text is the
' ProgressMessage of _epyr. Its PresentedObject override only passes values through to the base.
Namespace DALDATOR.Devices.Forms

    Public Class DevicePyrProgressBar
        Inherits DeviceProgressBar


        Public Sub New()
            MyBase.new
        End Sub

        Public Sub New(py As Py)
            MyBase.new(py)
        End Sub

        Protected Overrides ReadOnly Property IsVisible As Boolean
            Get
                Return IsVisible4Pyr
            End Get
        End Property

        Protected Overrides Function ProgressText2() As String
            Return String.Format("{0}", _epyr.ProgressMessage)
        End Function

#Region "Properties"


        Public Overrides Property PresentedObject As Object
            Get
                Return MyBase.PresentedObject
            End Get
            Set(value As Object)
                MyBase.PresentedObject = value

            End Set
        End Property


#End Region

    End Class

End Namespace
