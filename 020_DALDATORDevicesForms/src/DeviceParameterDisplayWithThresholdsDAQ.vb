' Display control that forwards each completed parameter read, with its event arguments, to
' Presentation.Helper_QueueReadParameterProperty; both constructors defer entirely to the base
' class.
Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterDisplayWithThresholdsDAQ
    Inherits DeviceParameterDisplayWithThresholds

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal padt As ParameterData)
        MyBase.New(padt)
    End Sub

    ''' <summary>
    ''' Handles Me binds this to the inherited ReadParameterCompleted event automatically, without
    ''' any AddHandler call.
    ''' </summary>
    Private Sub DeviceParameterDisplayWithThresholds_ReadParameterCompleted(ByVal sender As Object, ByVal e As RaiseEventArgs) Handles Me.ReadParameterCompleted
        Presentation.Helper_QueueReadParameterProperty(Me, e)
    End Sub

End Class
End Namespace
