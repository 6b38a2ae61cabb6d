Namespace Enums
''' <summary>
''' Where and how the ticks of a trend scaling are drawn.
''' </summary>
Public Enum ScalingTickOption
    None = 0
    eNone
    LinksUndRechtsOben
    LinksUndRechtsUnten
    LinksUndRechtsBeide
    Large
    Small
    SmallAndLarge
    Both
    AddAndLines
    Lines
    Near
    TickTwoSides
    Max0Min
    MEDIUM
End Enum
End Namespace
