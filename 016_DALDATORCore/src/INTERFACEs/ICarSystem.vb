' Defines the CarSystem drawing contract: X and Y ranges with text, unit, display format, grids
' and reversal, methods that turn values and positions into one another, and Draw methods for
' points, lines, zones, rectangles, images, grids, mouse markers, zoom frames and logos.
' ICarSystem also inherits all of IScaling for axis labels and ticks, plus IDisposableEx. Most
' appearance and range values are read-only properties paired with Set members, so through this
' interface they change only by calling the setter. Two small cancel interfaces are declared
' beside it.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes

Namespace INTERFACEs

    ''' <summary>
    ''' ICancelSync and ICancelAsync have no members in common, so a class can implement either one
    ''' or both.
    ''' </summary>
    Public Interface ICancelSync
        Sub Cancel()
        Sub Cancel(ByVal Milliseconds As Integer)
    End Interface

    Public Interface ICancelAsync
        Sub CancelAsync()
    End Interface


    Public Interface ICarSystem
        Inherits IScaling, IDisposableEx

        ''' <summary>
        ''' The format can be set through the read-write property or through SetRangeXdisplayFormat;
        ''' only the function returns a Boolean to the caller.
        ''' </summary>
        Property RangeXdisplayFormat() As String
        Function SetRangeXdisplayFormat(ByVal value As String) As Boolean

        ''' <summary>
        ''' Y offers the same two ways of setting the format as X.
        ''' </summary>
        Property RangeYdisplayFormat() As String
        Function SetRangeYdisplayFormat(ByVal value As String) As Boolean

        ''' <summary>
        ''' RangeXspread is writable both as a property and through SetRangeXspread, and this
        ''' interface declares no Y counterpart.
        ''' </summary>
        Property RangeXspread() As RangeF
        Sub SetRangeXspread(ByVal value As RangeF)


        ReadOnly Property ClipRectangle() As Rectangle
        Sub SetClipRectangle(ByVal value As Rectangle)

        Function DrawTitleX() As Rectangle
        Function DrawTitleY() As Rectangle

        ReadOnly Property ClipBackColor() As Color
        Sub SetClipBackColor(ByVal value As Color)

        ReadOnly Property g() As Graphics
        Sub SetGraphics(ByVal g As Graphics)

        ReadOnly Property AutoSize() As Boolean 
        Sub SetAutoSize(ByVal value As Boolean) 

        ReadOnly Property CarSysBounds() As Rectangle
        Sub SetCarSysBounds(ByVal value As Rectangle)

        ReadOnly Property CarSysPadding() As Padding
        Sub SetCarSysPadding(ByVal value As Padding)

        ReadOnly Property CarSysBackColor() As Color
        Sub SetCarSysBackColor(ByVal value As Color)

        ReadOnly Property CarSysForeColor() As Color
        Sub SetCarSysForeColor(ByVal value As Color)

        ReadOnly Property Font() As Font
        Sub SetFont(ByVal value As Font)


        ''' <summary>
        ''' X accepts either a RangeF or a Range, and Y has the same pair of overloads further down;
        ''' whichever overload is used, RangeX and RangeY read back as RangeF.
        ''' </summary>
        Function SetRangeX(ByVal value As RangeF) As Boolean
        Function SetRangeX(ByVal value As Range) As Boolean
        Function SetRangeY(ByVal value As Range) As Boolean


        ReadOnly Property RangeX() As RangeF

        Sub SetRangeXtext(ByVal value As String)
        ReadOnly Property RangeXtext() As String

        ''' <summary>
        ''' The unit setters return a Boolean, while the matching text setters are Subs and return
        ''' nothing.
        ''' </summary>
        Function SetRangeXunit(ByVal value As String) As Boolean
        ReadOnly Property RangeXunit() As String


        Function SetRangeY(ByVal value As RangeF) As Boolean

        ReadOnly Property RangeY() As RangeF

        Sub SetRangeYtext(ByVal value As String)
        ReadOnly Property RangeYtext() As String

        Function SetRangeYunit(ByVal value As String) As Boolean
        ReadOnly Property RangeYunit() As String


        ''' <summary>
        ''' Each axis has a grid overload that takes an explicit gridStep and one that takes none;
        ''' GetGridX and GetGridY below return one Double rather than an array.
        ''' </summary>
        Function GetGridsY(ByVal gridStep As Double) As Double()
        Function GetGridsY() As Double()
        ''' <summary>
        ''' GetPositionX and GetPositionY take a value, while GetCarSysX and GetCarSysY take a
        ''' position; all four return Double.
        ''' </summary>
        Function GetPositionX(ByVal value As Double) As Double
        Function GetPositionY(ByVal value As Double) As Double

        Function GetCarSysX(ByVal xPosition As Double) As Double
        Function GetCarSysY(ByVal yPosition As Double) As Double
        Function GetGridsX(ByVal gridStep As Double) As Double()
        Function GetGridsX() As Double()

        Function GetGridX() As Double
        Function GetGridY() As Double
        ''' <summary>
        ''' Both options default to False, and the default used is the one of the reference's type,
        ''' so calls through ICarSystem get False whatever an implementing class declares.
        ''' </summary>
        Shadows Function GetMousePoint(ByVal control As Control, _
                                       Optional ByVal limitIfOutOfRange As Boolean = False, _
                               Optional ByVal round As Boolean = False) As OsiPointF

        Function Contains(ByVal x As Double, ByVal y As Double) As Boolean
        Function Contains(ByVal p As OsiPointF) As Boolean

        Sub DrawEmpty()
        Sub DrawEmpty(ByVal carSysColor As Color)

        Sub DrawAxis()
        Sub DrawAxis(ByVal pen As Pen)
        Sub DrawAxisX()
        Sub DrawAxisX(ByVal pen As Pen)
        Sub DrawAxisY()
        Sub DrawAxisY(ByVal pen As Pen)


        ''' <summary>
        ''' Point, OsiPointF and STpoint each have a chain of overloads that adds a pen, stepping,
        ''' marking and finally flags with a font and visibility; the STpoint chain stops at the
        ''' pen. Every overload returns a Point array.
        ''' </summary>
        Function DrawPoints(ByVal pointArray() As Point) As Point()
        Function DrawPoints(ByVal pointArray() As Point, _
                                              ByVal pen As Pen) As Point()
        Function DrawPoints(ByVal pointArray() As Point, _
                            ByVal pen As Pen, _
                            ByVal pointStepped As Boolean) As Point()

        Function DrawPoints(ByVal pointArray() As Point, _
                            ByVal pen As Pen, _
                            ByVal pointStepped As Boolean, _
                            ByVal pointMarked As Boolean) As Point()
        Function DrawPoints(ByVal pointArray() As Point, _
                    ByVal pen As Pen, _
                    ByVal pointStepped As Boolean, _
                    ByVal pointMarked As Boolean, _
                    ByVal flags As OsiFlagCollection, _
                    ByVal flagFont As Font, _
                    ByVal flagVisible As Boolean) As Point()

        Function DrawPoints(ByVal pointArrayF() As OsiPointF) As Point()
        Function DrawPoints(ByVal pointArrayF() As OsiPointF, _
                            ByVal pen As Pen) As Point()
        Function DrawPoints(ByVal pointArrayF() As OsiPointF, _
                            ByVal pen As Pen, _
                            ByVal pointStepped As Boolean) As Point()

        Function DrawPoints(ByVal pointArrayF() As OsiPointF, _
                            ByVal pen As Pen, _
                            ByVal pointStepped As Boolean, _
                            ByVal pointMarked As Boolean) As Point()
        Function DrawPoints(ByVal pointArrayF() As OsiPointF, _
                    ByVal pen As Pen, _
                    ByVal pointStepped As Boolean, _
                    ByVal pointMarked As Boolean, _
                    ByVal flags As OsiFlagCollection, _
                    ByVal flagFont As Font, _
                    ByVal flagVisible As Boolean) As Point()

        Function DrawPoints(ByVal pointArray() As STpoint) As Point()
        Function DrawPoints(ByVal pointArray() As STpoint, _
                            ByVal pen As Pen) As Point()

        ''' <summary>
        ''' DrawPoint returns a single Point; its overloads add a pen, a text, text with a pen, or
        ''' text with a pen and a background colour.
        ''' </summary>
        Function DrawPoint(ByVal x As Double, ByVal y As Double) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, _
                           ByVal pen As Pen) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, _
                           ByVal text As String) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, _
                   ByVal text As String, ByVal pen As Pen) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, _
                           ByVal text As String, ByVal pen As Pen, _
                           ByVal backGroundColor As Color) As Point
        ''' <summary>
        ''' Both endpoints are given as Double pairs, but the result is a Point array, not a single
        ''' Point.
        ''' </summary>
        Function DrawLine(ByVal x1 As Double, _
                          ByVal y1 As Double, _
                          ByVal x2 As Double, _
                          ByVal y2 As Double) As Point()
        Function DrawLine(ByVal x1 As Double, _
                          ByVal y1 As Double, _
                          ByVal x2 As Double, _
                          ByVal y2 As Double, _
                          ByVal pen As Pen) As Point()

        ''' <summary>
        ''' A zone is given as an X and a Y RangeF; the fill is either the default, a Brush, or a
        ''' two-colour gradient whose direction is a System.Drawing.Drawing2D.LinearGradientMode.
        ''' </summary>
        Function DrawZone(ByVal xRange As RangeF, _
                          ByVal yRange As RangeF) As Rectangle
        Function DrawZone(ByVal xRange As RangeF, _
                          ByVal yRange As RangeF, _
                          ByVal brush As Brush) As Rectangle
        Function DrawZone(ByVal xRange As RangeF, _
                          ByVal yRange As RangeF, _
                          ByVal startColor As Color, _
                          ByVal endColor As Color, _
                          ByVal linearGradientMode As Drawing2D.LinearGradientMode) As Rectangle
        ''' <summary>
        ''' FillRectangle takes either a Rectangle or an X/Y RangeF pair declared below, and each
        ''' form has an overload with a Brush.
        ''' </summary>
        Function FillRectangle(ByVal vRect As Rectangle) As Rectangle  
        Function FillRectangle(ByVal vRect As Rectangle, ByVal vBrush As Brush) As Rectangle 

        Function DrawRectangle(ByVal xRange As RangeF, _
                               ByVal yRange As RangeF) As Rectangle
        Function DrawRectangle(ByVal xRange As RangeF, _
                               ByVal yRange As RangeF, _
                               ByVal pen As Pen) As Rectangle

        Function FillRectangle(ByVal xRange As RangeF, _
                               ByVal yRange As RangeF) As Rectangle
        Function FillRectangle(ByVal xRange As RangeF, _
                               ByVal yRange As RangeF, _
                               ByVal vBrush As Brush) As Rectangle

        ''' <summary>
        ''' The bitmap is placed by X and Y RangeF spans, the same way DrawZone and DrawRectangle
        ''' take their area.
        ''' </summary>
        Function DrawImage(ByVal vImage As Bitmap, _
                                   ByVal xRange As RangeF, _
                                   ByVal yRange As RangeF) As Rectangle



        ''' <summary>
        ''' Grid drawing comes in three depths: defaults only, a pen, or a grid array plus a pen,
        ''' for example a Double array returned by GetGridsX or GetGridsY.
        ''' </summary>
        Sub DrawGrids()
        Sub DrawGrids(ByVal pen As Pen)
        Sub DrawGrids(ByVal xGrids() As Double, _
                      ByVal pen As Pen)
        Sub DrawGridsX()
        Sub DrawGridsX(ByVal pen As Pen)
        Sub DrawGridsX(ByVal xGrids() As Double, ByVal pen As Pen)
        Sub DrawGridsY()
        Sub DrawGridsY(ByVal pen As Pen)
        Sub DrawGridsY(ByVal vGridsY() As Double, ByVal pen As Pen)

        ''' <summary>
        ''' Each mouse helper takes a Control and a Pen, and vRound defaults to False.
        ''' ICarSystemControl shadows these four helpers with forms that have no Control parameter.
        ''' </summary>
        Function DrawMousePoint(ByVal control As Control, _
                                ByVal pen As Pen, _
                                Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseCross(ByVal control As Control, _
                       ByVal pen As Pen, _
                       Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseXaxis(ByVal control As Control, _
                               ByVal pen As Pen, _
                               Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseYaxis(ByVal control As Control, _
                               ByVal pen As Pen, _
                               Optional ByVal vRound As Boolean = False) As Point

        ''' <summary>
        ''' DrawZoomNet takes OsiPointF corners and DrawZoomPxl takes Point corners; each also has a
        ''' two-argument form without explicit fore and back colours.
        ''' </summary>
        Function DrawZoomNet(ByVal p1 As OsiPointF, _
                                 ByVal p2 As OsiPointF, _
                                 ByVal foreColor As Color, _
                                 ByVal backColor As Color) As Rectangle
        Function DrawZoomNet(ByVal p1 As OsiPointF, _
                                 ByVal p2 As OsiPointF) As Rectangle

        Function DrawZoomPxl(ByVal p1 As Point, _
                                 ByVal p2 As Point, _
                                 ByVal foreColor As Color, _
                                 ByVal backColor As Color) As Rectangle
        Function DrawZoomPxl(ByVal p1 As Point, _
                                 ByVal p2 As Point) As Rectangle

        ''' <summary>
        ''' The logo is positioned by a ContentAlignment, not by coordinates.
        ''' </summary>
        Function DrawLogo(ByVal vLogo As Bitmap, _
                          ByVal vTextAlign As ContentAlignment) As Rectangle

        Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean


        ''' <summary>
        ''' The renderer is typed Object, so callers must cast it to its actual type before using
        ''' any of its members.
        ''' </summary>
        Sub SetRenderer(ByVal value As Object)
        ReadOnly Property Renderer() As Object

        ''' <summary>
        ''' Each axis has set and read pairs for user step, grid count, auto mode and reversal; only
        ''' the auto flags are also read-write properties, with setters that return a Boolean.
        ''' </summary>
        Sub SetRangeXgridUserStep(ByVal value As Double)
        ReadOnly Property RangeYgridUserStep() As Double
        Sub SetRangeYgridUserStep(ByVal value As Double)
        ReadOnly Property RangeXgridUserStep() As Double
        Sub SetRangeXgridCount(ByVal value As Integer)
        Property RangeXgridAuto() As Boolean
        Function SetRangeXgridAuto(ByVal value As Boolean) As Boolean
        Property RangeYgridAuto() As Boolean
        Function SetRangeYgridAuto(ByVal value As Boolean) As Boolean

        ReadOnly Property RangeXgridCount() As Integer
        Sub SetRangeYgridCount(ByVal value As Integer)
        ReadOnly Property RangeYgridCount() As Integer
        Sub SetRangeXreversed(ByVal value As Boolean)
        ReadOnly Property RangeXreversed() As Boolean
        Sub SetRangeYreversed(ByVal value As Boolean)
        ReadOnly Property RangeYreversed() As Boolean

        ''' <summary>
        ''' UShort limits each dimension to 0 through 65535; converting a larger Integer such as
        ''' 70000 with CUShort throws an OverflowException.
        ''' </summary>
        Function CreateTransparentImage(ByVal imageWidth As UShort, _
                            ByVal imageHeight As UShort) As Bitmap


        ''' <summary>
        ''' The draw area is an IDrawAreaBase that this interface lets callers change only through
        ''' SetDrawArea.
        ''' </summary>
        Sub SetDrawArea(ByVal value As IDrawAreaBase)
        ReadOnly Property DrawArea() As IDrawAreaBase


    End Interface

End Namespace
