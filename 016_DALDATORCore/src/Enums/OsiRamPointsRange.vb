' Point range selectors; All aliases AllPoints at -1, and NotSet is -2.
Namespace Enums
Public Enum OsiRamPointsRange
    AllPoints = -1
    ZoomedPoints = 0
    All = AllPoints
    Offline = 1
    NotSet = -2
    OnlineDataRam = 2
    OfflineCurrentRam = 3
End Enum
End Namespace
