' Selection and draw modes, implicitly numbered from 0 (None) to 10 (Area).
Namespace Enums
Public Enum DrawSelectionMode
    None
    NetSelection
    Move
    [Size]
    Copy
    NO_DRAW_MODE
    NET_DRAW_MODE
    RESIZE_DRAW_MODE
    COMMIT_DRAW_MODE
    COPY_DRAW_MODE
    Area
End Enum
End Namespace
