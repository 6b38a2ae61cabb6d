Namespace Enums
''' <summary>
''' Why an input text box ended editing.
''' </summary>
Public Enum TextBoxInputEndEditReason
    Accept
    Cancel
End Enum
End Namespace
