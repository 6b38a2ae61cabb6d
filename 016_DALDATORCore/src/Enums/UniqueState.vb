Namespace Enums
''' <summary>
''' Which channels a scaling, selection or view applies to: the unique (own-scaled, right-hand) channels, the others, or all.
''' </summary>
Public Enum UniqueState
    None = 0
    [False]
    [True]
    UniqueYBox
    All
    Left
    Right
    Both
    DontCare
    Unique
    NonUnique
    Stand
    Dynamisch
    NotUnique
    Zero
    One
    Two
    Channel_A
    Channel_B
    actualData
    Enabled
    always
    NotGiven
    Selected
    LeftOnly
    RightOnly
    MainChannel
    Active
    Unknown
    Cancel
    Offline
    Off_Unique
    Online
    UniqueStateB
    UniqueStateA
    UniqueStateC
    Normal
    AboveInterval
    BelowInterval
    Common
    OSD
    Systemwert
    Custom
End Enum
End Namespace
