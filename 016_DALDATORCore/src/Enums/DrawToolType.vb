Namespace Enums
''' <summary>
''' Types of Objects which can be created into Draw
''' </summary>
''' <remarks></remarks>
Public Enum DrawToolType
    ''' <summary>
    ''' Pointer is 0, the tool of an unset field.
    ''' </summary>
    Pointer
    Rectangle
    Ellipse
    Line
    Polygon
    Point
    Label
End Enum
End Namespace
