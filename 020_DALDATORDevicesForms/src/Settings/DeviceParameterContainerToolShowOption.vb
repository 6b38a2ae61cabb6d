' Names the control styles a parameter container tool can show, including a template option.
Namespace DALDATOR.Devices.Forms.Settings
Public Enum DeviceParameterContainerToolShowOption
	ComboBox
	TextBox
	NumericUpDown
	Label
	Display
    ComboBoxV2
    DisplaysWithThresholds
    Template
End Enum
End Namespace
