' DAQ variant of the parameter label. Its constructors forward to DeviceParameterLabel, and its
' two factory overrides return the base results unchanged. Both the QueueParameterTaskRequired and
' ReadParameterCompleted events are routed to Helper_QueueReadParameterProperty, with the label
' itself as the sender.
Imports DALDATOR.API.Parameter
Imports DALDATOR.Devices.Forms.Interfaces
Imports DALDATOR.Framework.Core

Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterLabelDAQ
    Inherits DeviceParameterLabel

    Public Sub New()

    End Sub

    Public Sub New(ByVal pahd As ParameterHeader)
        MyBase.New(pahd)

    End Sub
    Public Sub New(ByVal pahd As ParameterHeader, ByVal presentedparameterproperty As Parameter.ParameterProperty)
        ' Unpacks the header into its source object and short name, so this overload reaches the
        ' base constructor that takes a Py, a parameter name and a property.
        MyBase.New(pahd.SourceObject, pahd.ShortName, presentedparameterproperty)

    End Sub

    Public Sub New(ByVal py As Py, ByVal presentedparameter As String)
        ' When no property is given, the label defaults to ByMinMaxOfActualValue.
        MyBase.New(py, presentedparameter, DALDATOR.API.Parameter.Parameter.ParameterProperty.ByMinMaxOfActualValue)

    End Sub

    Public Sub New(ByVal py As Py, ByVal presentedparameter As String, ByVal presentedparameterproperty As Parameter.ParameterProperty)
        MyBase.New(py, presentedparameter, presentedparameterproperty)

    End Sub

    Protected Overloads Overrides Function CreatePresention(ByVal py As Py _
                        , ByVal presentedparameter As String _
                        , ByVal presentedparameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty) _
                        As DevicePresentation
        Return MyBase.CreatePresention(py, presentedparameter, presentedparameterproperty)
    End Function

    Protected Overloads Overrides Function CreateDeviceParameterMenuStripContext() As MenuStrip.DeviceParameterMenuStripContext
        Return MyBase.CreateDeviceParameterMenuStripContext()
    End Function

    ''' <summary>
    ''' Both handlers call the same helper, so a queue request and a finished read lead to the same
    ''' follow-up call.
    ''' </summary>
    Private Sub DeviceParameterLabelDAQ_QueueParameterTaskRequired(sender As Object, e As EventArgs) Handles Me.QueueParameterTaskRequired
        Helper_QueueReadParameterProperty(Me, e)
    End Sub

    Private Sub DeviceParameterLabelDAQ_ReadParameterCompleted(sender As Object, e As RaiseEventArgs) Handles Me.ReadParameterCompleted
        Helper_QueueReadParameterProperty(Me, e)
    End Sub

End Class
End Namespace
