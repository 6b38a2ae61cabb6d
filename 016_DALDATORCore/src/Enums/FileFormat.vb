Namespace Enums
''' <summary>
''' Unknown is 0. i12New and i12Old are 5 and 6.
''' </summary>
Public Enum FileFormat
    Unknown
    Raw
    MsMPEG4v3
    Thermo
    TheSameAsFileExtention
    i12New  'DANGER: SHOULD ONLY BE IN HERE
    i12Old   'DANGER: SHOULD ONLY BE IN HERE
    Format5
    Noformat
End Enum
End Namespace
