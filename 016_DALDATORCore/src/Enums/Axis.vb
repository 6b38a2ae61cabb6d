Namespace Enums
Public Enum Axis

    ''' <summary>
    ''' XY is a separate value, 2. X Or Y gives 1.
    ''' </summary>
    X
    Y
    XY
End Enum
End Namespace
