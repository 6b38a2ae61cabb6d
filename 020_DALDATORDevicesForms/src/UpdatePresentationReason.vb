' Reasons given for a presentation update: changes to the object, parameter, parent or settings, a
' connection notification, or Generic.
Namespace DALDATOR.Devices.Forms
Public Enum UpdatePresentationReason
	PresentedObjectChanged
	SourceObjectChanged
	PresentedParameterChanged
	PresentedParameterPropertyChanged
	ParentHandleCreated
	PresentationChanged
	ParentChanged
	SettingChanged
	SettingsChanged
	ConnectionNotification
	Generic
End Enum
End Namespace
