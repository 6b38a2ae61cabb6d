' Declares a drawing surface for an X/Y chart. It holds a Graphics object, clip and chart bounds,
' colours, a font, and X and Y ranges. It converts between values and positions on each axis.
' Drawing methods render axes, grids, points, lines, zones, rectangles, images, mouse markers,
' zoom frames and a logo, and most of them return a Point, a Point array or a Rectangle. Scaling
' and disposal come from the inherited IScaling and IDisposableEx.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
    Public Interface ICarSystem : Inherits IScaling, IDisposableEx

#Region "Properties"

        ''' <summary>
        ''' Several settings have both a Property and a Set function that returns Boolean, so they
        ''' can be assigned plainly or through a call that reports a result.
        ''' </summary>
        Property RangeXdisplayFormat() As String
        Function SetRangeXdisplayFormat(ByVal value As String) As Boolean
        Property RangeYdisplayFormat() As String
        Function SetRangeYdisplayFormat(ByVal value As String) As Boolean
        ''' <summary>
        ''' RangeXspread is read-write and also has a Sub setter, which, unlike the display-format
        ''' setters above, returns nothing.
        ''' </summary>
        Property RangeXspread() As RangeF
        Sub SetRangeXspread(ByVal value As RangeF)

        ''' <summary>
        ''' No draw method takes a Graphics argument, so this setter is the only way this interface
        ''' offers to supply the surface they draw on.
        ''' </summary>
        Sub SetGraphics(ByVal g As Graphics)
        Sub SetClipRectangle(ByVal value As Rectangle)
        Function DrawTitleX() As Rectangle
        Function DrawTitleY() As Rectangle
        ReadOnly Property ClipRectangle() As Rectangle
        Sub SetClipBackColor(ByVal value As Color)
        ReadOnly Property ClipBackColor() As Color
        ReadOnly Property g() As Graphics

        ''' <summary>
        ''' Auto size, bounds, padding, colours and font each pair a Set method with a read-only
        ''' property, so every change goes through a method call.
        ''' </summary>
        Sub SetAutoSize(ByVal value As Boolean)
        ReadOnly Property AutoSize() As Boolean
        Sub SetCarSysBounds(ByVal value As Rectangle)
        ReadOnly Property CarSysBounds() As Rectangle
        Sub SetCarSysPadding(ByVal value As Padding)
        ReadOnly Property CarSysPadding() As Padding
        Sub SetCarSysBackColor(ByVal value As Color)
        ReadOnly Property CarSysBackColor() As Color
        Sub SetCarSysForeColor(ByVal value As Color)
        ReadOnly Property CarSysForeColor() As Color
        Sub SetFont(ByVal value As System.Drawing.Font)
        ReadOnly Property Font() As System.Drawing.Font

#End Region

#Region "Ranges"

        ''' <summary>
        ''' Range setters are overloaded for RangeF and Range and return Boolean, but the getters
        ''' are typed RangeF, so whatever was set is read back as RangeF.
        ''' </summary>
        Function SetRangeX(ByVal value As RangeF) As Boolean
        Function SetRangeX(ByVal value As Range) As Boolean
        Function SetRangeY(ByVal value As Range) As Boolean
        ReadOnly Property RangeX() As RangeF
        ''' <summary>
        ''' Text setters are Subs while unit setters are Boolean functions, so only a unit change
        ''' reports a result to the caller.
        ''' </summary>
        Sub SetRangeXtext(ByVal value As String)
        ReadOnly Property RangeXtext() As String
        Function SetRangeXunit(ByVal value As String) As Boolean
        ReadOnly Property RangeXunit() As String
        Function SetRangeY(ByVal value As RangeF) As Boolean
        ReadOnly Property RangeY() As RangeF
        Sub SetRangeYtext(ByVal value As String)
        ReadOnly Property RangeYtext() As String
        Function SetRangeYunit(ByVal value As String) As Boolean
        ReadOnly Property RangeYunit() As String

#End Region

#Region "Positions and Grids"

        ''' <summary>
        ''' Grid queries return Double arrays; the overloads without gridStep leave the step to the
        ''' implementing class.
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
        ''' Both optional flags default to False for callers using this interface, and the result is
        ''' an OsiPointF rather than a Point.
        ''' </summary>
        Function GetMousePoint(ByVal control As Control, Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As OsiPointF
        ''' <summary>
        ''' Contains is overloaded for two separate Double coordinates and for one OsiPointF.
        ''' </summary>
        Function Contains(ByVal x As Double, ByVal y As Double) As Boolean
        Function Contains(ByVal p As OsiPointF) As Boolean

#End Region

#Region "Drawings"

        ''' <summary>
        ''' Draw calls without a pen or colour leave that choice to the implementing class; the
        ''' overloads with one use the caller's.
        ''' </summary>
        Sub DrawEmpty()
        Sub DrawEmpty(ByVal carSysColor As Color)
        Sub DrawAxis()
        Sub DrawAxis(ByVal pen As Pen)
        Sub DrawAxisX()
        Sub DrawAxisX(ByVal pen As Pen)
        Sub DrawAxisY()
        Sub DrawAxisY(ByVal pen As Pen)

        ''' <summary>
        ''' DrawPoints overloads build up from a bare array to pen, stepped, marked and flag options
        ''' for Point and OsiPointF arrays. The STpoint overloads stop at a pen. Every overload
        ''' returns Point().
        ''' </summary>
        Function DrawPoints(ByVal pointArray As Point()) As Point()
        Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen) As Point()
        Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean) As Point()
        Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As Point()
        ''' <summary>
        ''' The flag options come as a group: an OsiFlagCollection, a Font and a Boolean
        ''' flagVisible.
        ''' </summary>
        Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As Point()
        Function DrawPoints(ByVal pointArrayF As OsiPointF()) As Point()
        Function DrawPoints(ByVal pointArrayF As OsiPointF(), ByVal pen As Pen) As Point()
        Function DrawPoints(ByVal pointArrayF As OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean) As Point()
        Function DrawPoints(ByVal pointArrayF As OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As Point()
        Function DrawPoints(ByVal pointArrayF As OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As Point()
        Function DrawPoints(ByVal pointArray As STpoint()) As Point()
        Function DrawPoints(ByVal pointArray As STpoint(), ByVal pen As Pen) As Point()

        ''' <summary>
        ''' DrawPoint takes Double coordinates and returns one Point; later overloads add a String,
        ''' then a Pen, then a background Color.
        ''' </summary>
        Function DrawPoint(ByVal x As Double, ByVal y As Double) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal pen As Pen) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen, ByVal backGroundColor As Color) As Point

        Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Point()
        Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal pen As Pen) As Point()

        ''' <summary>
        ''' DrawZone takes X and Y ranges and accepts either no fill argument, a Brush, or two
        ''' colours with a LinearGradientMode; each form returns a Rectangle.
        ''' </summary>
        Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle
        Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal brush As Brush) As Rectangle
        Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal startColor As Color, ByVal endColor As Color, ByVal linearGradientMode As LinearGradientMode) As Rectangle

        ''' <summary>
        ''' FillRectangle is overloaded both for a Rectangle and for an X and Y RangeF pair, while
        ''' DrawRectangle takes only ranges.
        ''' </summary>
        Function FillRectangle(ByVal vRect As Rectangle) As Rectangle
        Function FillRectangle(ByVal vRect As Rectangle, ByVal vBrush As Brush) As Rectangle
        Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle
        Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal pen As Pen) As Rectangle
        Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle
        Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal vBrush As Brush) As Rectangle
        Function DrawImage(ByVal vImage As Bitmap, ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle

        ''' <summary>
        ''' Grid drawers work without arguments, with a Pen, or with an explicit Double() of
        ''' positions, the same type that GetGridsX and GetGridsY return.
        ''' </summary>
        Sub DrawGrids()
        Sub DrawGrids(ByVal pen As Pen)
        Sub DrawGrids(ByVal xGrids As Double(), ByVal pen As Pen)
        Sub DrawGridsX()
        Sub DrawGridsX(ByVal pen As Pen)
        Sub DrawGridsX(ByVal xGrids As Double(), ByVal pen As Pen)
        Sub DrawGridsY()
        Sub DrawGridsY(ByVal pen As Pen)
        Sub DrawGridsY(ByVal vGridsY As Double(), ByVal pen As Pen)

        ''' <summary>
        ''' These mouse methods take a Control argument; ICarSystemControl adds overloads without
        ''' one. The optional vRound defaults to False.
        ''' </summary>
        Function DrawMousePoint(ByVal control As Control, ByVal pen As Pen, Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseCross(ByVal control As Control, ByVal pen As Pen, Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseXaxis(ByVal control As Control, ByVal pen As Pen, Optional ByVal vRound As Boolean = False) As Point
        Function DrawMouseYaxis(ByVal control As Control, ByVal pen As Pen, Optional ByVal vRound As Boolean = False) As Point

        ''' <summary>
        ''' DrawZoomNet takes OsiPointF points while DrawZoomPxl takes Point points; each has one
        ''' form with fore and back colours and one without.
        ''' </summary>
        Function DrawZoomNet(ByVal p1 As OsiPointF, ByVal p2 As OsiPointF, ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
        Function DrawZoomNet(ByVal p1 As OsiPointF, ByVal p2 As OsiPointF) As Rectangle
        Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point, ByVal foreColor As Color, ByVal backColor As Color) As Rectangle
        Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point) As Rectangle

        ''' <summary>
        ''' DrawLogo positions a Bitmap by a ContentAlignment value and returns a Rectangle.
        ''' </summary>
        Function DrawLogo(ByVal vLogo As Bitmap, ByVal vTextAlign As ContentAlignment) As Rectangle

#End Region

#Region "Misc"

        ''' <summary>
        ''' HandleException returns Boolean, so callers can branch on the outcome.
        ''' </summary>
        Function HandleException(ByVal sender As Object, ByVal ex As System.Exception) As Boolean

        ''' <summary>
        ''' Renderer is typed Object, so any value can be stored, and callers must cast it before
        ''' using members of a specific type.
        ''' </summary>
        Sub SetRenderer(ByVal value As Object)
        ReadOnly Property Renderer() As Object

        ''' <summary>
        ''' Grid user step, grid count and reversed flag exist for both axes, each written only
        ''' through its own Set method.
        ''' </summary>
        Sub SetRangeXgridUserStep(ByVal value As Double)
        ReadOnly Property RangeYgridUserStep() As Double
        Sub SetRangeYgridUserStep(ByVal value As Double)
        ReadOnly Property RangeXgridUserStep() As Double
        Sub SetRangeXgridCount(ByVal value As Integer)
        ''' <summary>
        ''' The auto flags are read-write properties that also have Boolean Set functions.
        ''' </summary>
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
        ''' Width and height are UShort, so each is limited to 0 through 65535; a negative size
        ''' cannot be passed.
        ''' </summary>
        Function CreateTransparentImage(ByVal imageWidth As UShort, ByVal imageHeight As UShort) As Bitmap

        ''' <summary>
        ''' The draw area is typed as the IDrawAreaBase interface, so any implementing class can be
        ''' attached.
        ''' </summary>
        Sub SetDrawArea(ByVal value As IDrawAreaBase)
        ReadOnly Property DrawArea() As IDrawAreaBase

#End Region

    End Interface

End Namespace
