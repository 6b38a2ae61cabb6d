' Axis selector whose many aliases share the values of X, Y and XY.
Namespace Enums
Public Enum Axis

    X
    Y
    XY
    Both = XY
    None = -1
    HorizontalX = X
    VerticalY = Y
    XAchse = X
    YAchse = Y
End Enum
End Namespace
