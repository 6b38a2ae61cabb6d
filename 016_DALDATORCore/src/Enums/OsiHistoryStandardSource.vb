' History sources, implicitly numbered from RAM (0) to HistoryOnlineLoaded (5).
Namespace Enums
Public Enum OsiHistoryStandardSource

    RAM
    Auto
    File
    Permanent
    NotSet
    HistoryOnlineLoaded
End Enum
End Namespace
