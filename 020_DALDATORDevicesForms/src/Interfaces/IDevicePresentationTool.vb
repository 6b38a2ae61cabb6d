' Contract for a control bound to a settable DevicePresentation and a presented object. It
' declares change events for the presentation, the presented object, and the settings as a whole
' or one setting, plus an event for source-object raise events.
Imports DALDATOR.Devices.Forms.Settings
Namespace DALDATOR.Devices.Forms.Interfaces
Public Interface IDevicePresentationTool

	Event PresentationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	Event PresentedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	Event PresentationSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	Event PresentationSettingChanged(ByVal sender As Object, ByVal e As DevicePresentationSettingChangedEventArgs)
	Event PresentationSourceObjectRaiseEvent(ByVal sender As Object, ByVal e As RaiseEventArgs)

	Property PresentedObject() As Object
    Property Presentation() As DevicePresentation

End Interface
End Namespace
