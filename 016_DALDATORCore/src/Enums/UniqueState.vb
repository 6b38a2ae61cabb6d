Namespace Enums
''' <summary>
''' Which channels a scaling, selection or view applies to: the unique (own-scaled, right-hand) channels, the others, or all.
''' The readers mark a unique channel with -1 (CInt(True), CType(-1, UniqueState)) and any other with 0.
''' The channel sides are the group names the Osi controls open with: Left (= Stand, NotUnique, Nothing) holds the
''' default channels, Right (= NotGiven) the other side; Channel_A/Channel_B and LeftOnly/RightOnly are the same two sides.
''' </summary>
Public Enum UniqueState
    None = 0
    [False] = None
    Unique = -1
    [True] = Unique
    UniqueYBox = 1
    All
    Left = None
    Right = 4
    Both
    DontCare
    NonUnique
    Stand = Left
    Dynamisch = 9
    NotUnique = Left
    Zero = 11
    One
    Two
    Channel_A = Left
    Channel_B = Right
    actualData = 16
    Enabled
    always
    NotGiven = Right
    Selected = 20
    LeftOnly = Left
    RightOnly = Right
    MainChannel = 23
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
