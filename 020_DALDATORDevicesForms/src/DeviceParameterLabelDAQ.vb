' A parameter label that keeps the presentation and menu behaviour of DeviceParameterLabel
' unchanged and adds only its handling of two of its own events. Its constructors pass straight to
' the base, either filling in a default property or unpacking a parameter header.
' QueueParameterTaskRequired and ReadParameterCompleted both go to the same Presentation helper,
' with this label and the event arguments. As a result, a finished read takes the same path as a
' request to queue work.
Imports DALDATOR.API.Parameter

Namespace DALDATOR.Devices.Forms
Public Class DeviceParameterLabelDAQ

    Inherits DeviceParameterLabel

    Public Sub New()
        MyBase.New()

    End Sub

    Sub New(ByVal pahd As ParameterHeader)
        MyBase.New(pahd)

    End Sub

    ''' <summary>
    ''' The source object comes from the header through its SourceObjectEventArgs type, and the
    ''' header's ShortName names the parameter, so the label presents whichever parameter that
    ''' header describes.
    ''' </summary>
    Sub New(ByVal pahd As ParameterHeader, ByVal presentedparameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty)
        MyBase.New(CType(pahd, SourceObjectEventArgs).SourceObject, _
                   pahd.ShortName, _
                   presentedparameterproperty)

    End Sub


    ''' <summary>
    ''' Callers that give only a name get the CurrentDisplayed property.
    ''' </summary>
    Sub New(ByVal py As Py, ByVal presentedparameter As String)
        MyBase.New(py, presentedparameter, DALDATOR.API.Parameter.Parameter.ParameterProperty.CurrentDisplayed)

    End Sub

    Sub New(ByVal py As Py, ByVal presentedparameter As String, ByVal presentedparameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty)
        MyBase.New(py, presentedparameter, presentedparameterproperty)

    End Sub


    Protected Overrides Function CreatePresention(ByVal py As Py, _
                                                  ByVal presentedparameter As String, _
                                                  ByVal presentedparameterproperty As DALDATOR.API.Parameter.Parameter.ParameterProperty) As DevicePresentation

        Return MyBase.CreatePresention(py, presentedparameter, presentedparameterproperty)
    End Function

    Protected Overrides Function CreateDeviceParameterMenuStripContext() As MenuStrip.DeviceParameterMenuStripContext
        Return MyBase.CreateDeviceParameterMenuStripContext()
    End Function

    Private Sub DeviceParameterLabelDAQ_QueueParameterTaskRequired(ByVal sender As Object, _
                                                                  ByVal e As System.EventArgs) _
                                                                  Handles Me.QueueParameterTaskRequired
        Presentation.Helper_QueueReadParameterProperty(Me, e)
    End Sub

    Private Sub DeviceParameterLabelDAQ_ReadParameterCompleted(ByVal sender As Object, _
                                                               ByVal e As RaiseEventArgs) Handles Me.ReadParameterCompleted
        Presentation.Helper_QueueReadParameterProperty(Me, e)


    End Sub
End Class
End Namespace
