Namespace Enums
''' <summary>
''' Values follow declaration order, so add new names at the end to keep existing numbers.
''' </summary>
Public Enum ParamSettingName
    Value 'the value
    Device 'the device
    Name 'the name
    Text 'the text
    RangeF 'the range
    Sensornumber 'the sensornumber index
    LoadRequiredChanged 'the LoadRequiredChange
    SelectedSensornumber 'the selected sensornumber index
    Mask
    Measurement
    Tag
    Node
    Image
    [Protected]
    ToolTipText
    DigitalDisplay
    Index
    DALDATOR_UppData
    DALDATOR_PortWriteAtEnd
    DALDATOR_PortReadTo
    DALDATOR_PortReadTimeout
    DisplayName
    Validator
    VisibilityChanged
    ParamReadOnly
    ParamSupported
    ValueIsMeasurable
End Enum
End Namespace
