' Key names for the frame record settings dialog, numbered 0 to 3.
Namespace Enums
Public Enum FrameRecordSettingsDialogKeys
    Filename
    FrameRecordCodec
    RecordThresholdOption
    RecordThresholdTemperature
End Enum
End Namespace
