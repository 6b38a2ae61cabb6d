Namespace Enums
''' <summary>
''' Save to the current file, or save under a new name.
''' </summary>
Public Enum SaveFileType
    Save
    SaveAs
End Enum
End Namespace
