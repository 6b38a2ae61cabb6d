''' <summary>
''' Reasons for a file save; SaveToFile is zero and thus the default.
''' </summary>
Public Enum FileSaveReason
    SaveToFile
    SaveAs
    CloseProject
    PresetFile
    Following_FStorageEnum
End Enum
