Namespace Enums
''' <summary>
''' Which channels a scaling, selection or view applies to: the unique (own-scaled, right-hand) channels, the others, or all.
''' The readers mark a unique channel with -1 (CInt(True), CType(-1, UniqueState)) and any other with 0.
''' </summary>
Public Enum UniqueState
    None = 0
    [False] = None
    Unique = -1
    [True] = Unique
    UniqueYBox = 1
    All
    Left
    Right
    Both
    DontCare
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
