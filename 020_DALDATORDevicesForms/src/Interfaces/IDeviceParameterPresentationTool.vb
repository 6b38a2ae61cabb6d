' Contract for a tool that presents one parameter, named by a string, and one of its properties,
' with change events for both. Further events carry RaiseEventArgs for queued parameter tasks,
' completed reads, presenting data and value changes.
Imports DALDATOR.API.Parameter
Namespace DALDATOR.Devices.Forms.Interfaces
Public Interface IDeviceParameterPresentationTool

	Event PresentedParameterChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	Event PresentedParameterPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	Event QueueParameterTaskRequired(ByVal sender As Object, ByVal e As RaiseEventArgs)
	Event ReadParameterCompleted(ByVal sender As Object, ByVal e As RaiseEventArgs)

	Event PresentingData(ByVal sender As Object, ByVal e As RaiseEventArgs)
	Event ParameterValueChanged(ByVal sender As Object, ByVal e As RaiseEventArgs)

	Property PresentedParameter() As String
	Property PresentedParameterProperty() As Parameter.ParameterProperty

End Interface
End Namespace
