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

    ''' <summary>
    ''' No tool; below Pointer, so "Value > _Unknow" means a real tool.
    ''' </summary>
    None = -1
    [nothing] = None
    _Unknow = None
    ''' <summary>
    ''' Names the drawing, comment and menu code use for the tools above.
    ''' </summary>
    PLAIN = Pointer
    DrawRect = Rectangle
    DrawRectangle = Rectangle
    DrawEllipse = Ellipse
    DrawLine = Line
    DrawPolygon = Polygon
    DrawPoint = Point
    DrawTool_CrossCursor = Point
    ReferencePoint = Point
    DrawCaption = Label
    CommentLabel = Label
    CommentRectangle = Rectangle
    CommentEllipse = Ellipse
    InputField = Label
    All = 8
End Enum
End Namespace
