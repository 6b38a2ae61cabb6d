' Consecutive negative codes from -2000 (Empty) to -1997 (sync_C).
Namespace Enums
Public Enum OsiSampleFlag
    Empty = -2000
    Pause = -1999
    Threshold = -1998
    sync_C = -1997
End Enum
End Namespace
