' Models a two-axis coordinate system painted into a GDI+ Graphics. It keeps each axis's value
' range, title, unit, grid settings, colors and layout, and hands every drawing or conversion
' request to a CarSystemRenderer along with the current bounds and ranges. A caller supplies the
' Graphics through SetGraphics, configures ranges and bounds through the Set methods, and then
' calls the Draw methods. Many overloads fill in defaults such as black pens and chain down to one
' full overload. Grid values come from GetGridsX and GetGridsY, which measure a text template in
' the current font; scaling labels and ticks reuse those grids. Reading RangeX or RangeY applies
' the reversal flags, and RangeX also adds a spread that SetRangeX removes before storing.
Imports System.Drawing
Imports System.Windows.Forms

Imports DALDATOR.Core.Collections
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

''' <summary>
''' Property grids show instances as an expandable object, and the debugger shows them through
''' ToString. State is kept in private fields that change through the Set methods or through
''' property setters that forward to them, so overriding a Set method intercepts writes from both
''' paths, including the defaults applied during construction.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<DebuggerDisplay("{ToString}")> _
Public Class CarSystemClass : Inherits Classes.DALDATORBaseClassEx : Implements INTERFACEs.ICarSystem

#Region "variables"
#Region "renderer"
    ''' <summary>
    ''' The renderer does all geometry and painting; this class only passes it the Graphics, bounds,
    ''' ranges and options. SetRenderer can replace it, and Dispose can release it.
    ''' </summary>
    Private _renderer As CarSystemRenderer

    'rangeX
    Private _rangeX As DALDATOR.Core.Structures.RangeF
    ''' <summary>
    ''' This is a Double, matching SetRangeXgridUserStep, so fractional steps are kept as given. A
    ''' step of 0, together with a zero grid count, switches the axis to automatic grids.
    ''' </summary>
    Private _rangeXgridUserStep As Double
    ''' <summary>
    ''' Raw X grid count. RangeXgridCount reports 0 in its place while RangeXgridAuto is True, and a
    ''' count of 0 together with a user step of 0 forces auto mode on.
    ''' </summary>
    Private _rangeXgridCount As Integer

    ''' <summary>
    ''' X axis title, drawn centered along the bottom edge by DrawTitleX and stored in the
    ''' ScalingData snapshot.
    ''' </summary>
    Private _rangeXtext As String
    ''' <summary>
    ''' Unit text that goes into the renderer's text template, so it changes the measured label size
    ''' handed to the grid and label calculations.
    ''' </summary>
    Private _rangeXunit As String
    ''' <summary>
    ''' Alignment used by the parameterless DrawRangeXscaling; the fuller overloads overwrite it
    ''' with their argument.
    ''' </summary>
    Private _rangeXtextAlign As ContentAlignment
    ''' <summary>
    ''' Tick option read by the tick methods that take no explicit option; it starts as eNone.
    ''' </summary>
    Private _rangeXticksOption As ScalingTickOption
    ''' <summary>
    ''' X scaling back color; the DrawRangeXscaling overloads that take a back color store it here
    ''' before drawing.
    ''' </summary>
    Private _rangeXbackColor As Color

    ''' <summary>
    ''' A value with more than zero ticks makes isDateAxis treat the X axis as a date axis. The
    ''' constructor stores New DateTime(), which has zero ticks, so the X axis starts as a numeric
    ''' axis.
    ''' </summary>
    Private _rangeXstartDate As DateTime

    'rangeY
    Private _rangeY As DALDATOR.Core.Structures.RangeF
    ''' <summary>
    ''' This is a Double, matching SetRangeYgridUserStep. A step of 0 with a zero grid count makes
    ''' RangeYgridAuto report True.
    ''' </summary>
    Private _rangeYgridUserStep As Double
    ''' <summary>
    ''' Raw Y grid count, hidden behind RangeYgridCount by the same auto-mode rule as the X count.
    ''' </summary>
    Private _rangeYgridCount As Integer

    ''' <summary>
    ''' Y axis title. DrawTitleY draws it rotated, and ToString places it first.
    ''' </summary>
    Private _rangeYtext As String
    ''' <summary>
    ''' Y unit text, used in the Y text template the same way the X unit is.
    ''' </summary>
    Private _rangeYunit As String
    Private _rangeYtextAlign As ContentAlignment
    ''' <summary>
    ''' Y tick option read by the Y tick methods that take no explicit option.
    ''' </summary>
    Private _rangeYticksOption As ScalingTickOption
    Private _rangeYbackColor As Color

    ''' <summary>
    ''' Passed to the renderer with the Y grids and text template. isDateAxis never treats the Y
    ''' axis as a date axis, whatever this holds.
    ''' </summary>
    Private _rangeYstartDate As DateTime

#End Region
#Region "circle"
    ''' <summary>
    ''' Graphics supplied by SetGraphics and exposed as g. Every drawing method paints through it,
    ''' so it must be set before drawing. Nothing in this class disposes it.
    ''' </summary>
    Private _g As Graphics
#End Region
#Region "circleSystem"
    ''' <summary>
    ''' Fill color for DrawEmpty; DrawEmpty(Color) overwrites it before filling.
    ''' </summary>
    Private _carSysBackColor As Color
    ''' <summary>
    ''' Font used to measure the axis text templates and titles. Its size therefore affects the
    ''' label sizes passed into grid calculations as well as the drawn text.
    ''' </summary>
    Private _Font As Font
    ''' <summary>
    ''' One fore color shared by the titles, the scaling text of both axes, and RangeXforeColor and
    ''' RangeYforeColor. Each full DrawRange*scaling overload overwrites it.
    ''' </summary>
    Private _carSysForeColor As Color
    ''' <summary>
    ''' Explicit drawing rectangle. CarSysBounds uses it only while AutoSize is False.
    ''' </summary>
    Private _carSysBounds As Rectangle
    ''' <summary>
    ''' Padding that CarSysBounds removes from whichever rectangle AutoSize selects.
    ''' </summary>
    Private _carSysPadding As System.Windows.Forms.Padding
#End Region
#Region "clip"
    ''' <summary>
    ''' Rectangle that CarSysBounds starts from while AutoSize is True, in place of _carSysBounds.
    ''' </summary>
    Private _clipRectangle As Rectangle
    ''' <summary>
    ''' Only stored and exposed through ClipBackColor; no drawing method in this class reads it.
    ''' </summary>
    Private _ClipBackColor As Color
#End Region
#Region "others"
    ''' <summary>
    ''' Chooses between the clip rectangle (True) and the explicit bounds (False) in CarSysBounds.
    ''' The constructor sets it to True.
    ''' </summary>
    Private _autoSize As Boolean

    ''' <summary>
    ''' Format string passed into the X text template and into DrawScaling. It stays Nothing until
    ''' one of the display format setters runs.
    ''' </summary>
    Private _rangeXdisplayFormat As String
    Private _rangeYdisplayFormat As String
    ''' <summary>
    ''' Explicit Y auto-grid flag. It matters only while the raw Y grid count or user step is
    ''' nonzero, because RangeYgridAuto reports True whenever both are zero.
    ''' </summary>
    Private _rangeYgridAuto As Boolean
    ''' <summary>
    ''' Explicit X auto-grid flag, governed by the same rule as the Y flag: it is ignored while the
    ''' raw X count and step are both zero.
    ''' </summary>
    Private _rangeXgridAuto As Boolean
#End Region

#End Region

#Region "<<constructor>>"

    ''' <summary>
    ''' The defaults are applied through the Overridable Set methods. Any override in a derived
    ''' class therefore runs here, before that derived class's own constructor body has run.
    ''' </summary>
    Public Sub New()

        MyBase.New(True)

        ' CreateInstance creates the renderer and sets ranges, texts, colors, font and bounds.
        ' CreateInstanceScaling then sets the tick options and text alignment.
        CreateInstance()
        CreateInstanceScaling()

    End Sub
    ''' <summary>
    ''' Both axes start at -10..10. The clip rectangle starts at 200x200, the explicit bounds at
    ''' 100x100, and padding at zero. Because AutoSize ends up True, CarSysBounds starts out from
    ''' the 200x200 clip rectangle, and the 100x100 bounds have no effect until AutoSize is turned
    ''' off.
    ''' </summary>
    Private Sub CreateInstance()

        ' The renderer is created first so that it already exists when the later setters run and
        ' when any method that delegates to it is called.
        Me._renderer = New CarSystemRenderer

        'rangeX
        Me.SetRangeX(New DALDATOR.Core.Structures.RangeF(-10, 10))

        Me.SetRangeXtext("x axis")
        Me.SetRangeXunit("")
        Me.SetRangeXbackColor(Color.Transparent)

        ' A default DateTime has zero ticks, so isDateAxis reports False for X until a real start
        ' date is set.
        Me.SetRangeXstartDate(New DateTime())

        'rangeY
        Me.SetRangeY(New DALDATOR.Core.Structures.RangeF(-10, 10))

        Me.SetRangeYtext("y axis")
        Me.SetRangeYunit("")
        Me.SetRangeYbackColor(Color.Transparent)

        Me.SetRangeYstartDate(New DateTime())

        'font
        Me.SetFont(New Font("Arial", 9))

        'clip
        Me.SetClipBackColor(Color.Transparent)
        ' This rectangle is the one CarSysBounds uses while AutoSize stays True.
        Me.SetClipRectangle(New Rectangle(0, 0, 200, 200))

        Me.SetCarSysBackColor(Color.Transparent)
        Me.SetCarSysForeColor(Color.Black)
        ' Stored for use once AutoSize is False; it is ignored until then.
        Me.SetCarSysBounds(New Rectangle(0, 0, 100, 100))
        Me.SetCarSysPadding(New System.Windows.Forms.Padding)

        'others
        Me.SetAutoSize(True)

    End Sub

    ''' <summary>
    ''' A repeated call returns at once because of IsDisposed. The renderer is disposed and its
    ''' reference cleared only when it implements IDisposable; otherwise the reference is kept. The
    ''' Graphics passed to SetGraphics is not disposed here.
    ''' </summary>
    Public Overrides Sub Dispose()

        If Me.IsDisposed = True Then Exit Sub

        If TypeOf Me.Renderer Is IDisposable Then
            CType(Me.Renderer, IDisposable).Dispose()
            Me._renderer = Nothing
        End If

        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' Starts with the Y title, then shows both ranges as read through RangeX and RangeY. Reversal
    ''' and the X spread are therefore already applied to the numbers shown.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{4} x={0}..{1}, y={2}..{3}", Me.RangeX.Min, Me.RangeX.Max, Me.RangeY.Min, Me.RangeY.Max, Me.RangeYtext)
    End Function
#End Region
#Region "properties"

    ''' <summary>
    ''' Stored as given. While AutoSize is on, this rectangle minus CarSysPadding becomes the
    ''' drawing area for every later call.
    ''' </summary>
    Public Overridable Sub SetClipRectangle(ByVal value As Rectangle) Implements ICarSystem.SetClipRectangle
        Me._clipRectangle = value
    End Sub
    Public Overridable ReadOnly Property ClipRectangle() As Rectangle Implements ICarSystem.ClipRectangle
        Get
            Return Me._clipRectangle
        End Get
    End Property


    ''' <summary>
    ''' The setter forwards to SetRangeXdisplayFormat, so an override of that method also sees
    ''' property writes.
    ''' </summary>
    Public Overridable Property RangeXdisplayFormat() As String Implements ICarSystem.RangeXdisplayFormat
        Get
            Return Me._rangeXdisplayFormat
        End Get
        Set(ByVal value As String)
            Me.SetRangeXdisplayFormat(value)
        End Set
    End Property
    Public Overridable Property RangeYdisplayFormat() As String Implements ICarSystem.RangeYdisplayFormat
        Get
            Return Me._rangeYdisplayFormat
        End Get
        Set(ByVal value As String)
            Me.SetRangeYdisplayFormat(value)
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the format actually changes. VB's string &lt;&gt; treats Nothing and
    ''' "" as equal, so switching between those two values returns False.
    ''' </summary>
    Public Overridable Function SetRangeXdisplayFormat(ByVal value As String) As Boolean Implements ICarSystem.SetRangeXdisplayFormat
        Dim u As Boolean = (Me._rangeXdisplayFormat <> value)
        Me._rangeXdisplayFormat = value
        Return u
    End Function
    ''' <summary>
    ''' Uses the same change rule as the X version: Nothing and "" count as equal.
    ''' </summary>
    Public Overridable Function SetRangeYdisplayFormat(ByVal value As String) As Boolean Implements ICarSystem.SetRangeYdisplayFormat
        Dim u As Boolean = (Me._rangeYdisplayFormat <> value)
        Me._rangeYdisplayFormat = value
        Return u
    End Function

    ''' <summary>
    ''' Stores the color before filling, so a later parameterless DrawEmpty reuses it.
    ''' </summary>
    Public Overridable Sub DrawEmpty(ByVal carSysBackColor As System.Drawing.Color) Implements ICarSystem.DrawEmpty
        Me.SetCarSysBackColor(carSysBackColor)
        Me._renderer.DrawEmpty(Me.g, Me.CarSysBackColor, Me.CarSysBounds)
    End Sub
    ''' <summary>
    ''' The axis lines are placed by the renderer from the current bounds and both ranges; this
    ''' method does no coordinate work of its own.
    ''' </summary>
    Public Overridable Sub DrawAxis(ByVal drawPen As Pen) Implements ICarSystem.DrawAxis
        Me._renderer.DrawAxis(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY)
    End Sub
    Public Overridable Sub DrawAxisX(ByVal drawPen As Pen) Implements ICarSystem.DrawAxisX
        Me._renderer.DrawAxisX(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY)
    End Sub
    Public Overridable Sub DrawAxisY(ByVal drawPen As Pen) Implements ICarSystem.DrawAxisY
        Me._renderer.DrawAxisY(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY)
    End Sub

    ''' <summary>
    ''' Each DrawPoints overload fills the omitted options with defaults: a black pen, not stepped,
    ''' not marked, no flags, no flag font and flags hidden. It then returns the pixel array
    ''' produced by the renderer.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray() As System.Drawing.Point) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, Pens.Black, Me.RangeX, Me.RangeY, pointArray, False, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArray() As System.Drawing.Point, ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, False, False, Nothing, Nothing, False)
    End Function
    ''' <summary>
    ''' Only the stepped option is taken from the caller; marking and flags keep their defaults.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray() As System.Drawing.Point, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, pointStepped, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArray() As System.Drawing.Point, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, pointStepped, pointMarked, Nothing, Nothing, False)
    End Function
    ''' <summary>
    ''' This overload passes every option through, including the flag collection, its font and its
    ''' visibility.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray() As System.Drawing.Point, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As Font, ByVal flagVisible As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    ''' <summary>
    ''' The OsiPointF overloads mirror the Point overloads, with the same defaults, for fractional
    ''' input points.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArrayF() As DALDATOR.Core.Structures.OsiPointF) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, Pens.Black, Me.RangeX, Me.RangeY, pointArrayF, False, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArrayF() As DALDATOR.Core.Structures.OsiPointF, ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArrayF, False, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArrayF() As DALDATOR.Core.Structures.OsiPointF, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArrayF, pointStepped, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArray() As DALDATOR.Core.Structures.OsiPointF, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, pointStepped, pointMarked, Nothing, Nothing, False)
    End Function
    ''' <summary>
    ''' This is the full OsiPointF form, with every option passed straight to the renderer.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArrayF() As DALDATOR.Core.Structures.OsiPointF, ByVal pen As System.Drawing.Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As Font, ByVal flagVisible As Boolean) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArrayF, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    ''' <summary>
    ''' The STpoint overloads call a renderer DrawPoints that takes one Boolean option fewer, so
    ''' only a single False precedes the flag arguments.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray() As DALDATOR.Core.Structures.STpoint) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, Pens.Black, Me.RangeX, Me.RangeY, pointArray, False, Nothing, Nothing, False)
    End Function
    Public Overridable Function DrawPoints(ByVal pointArray() As DALDATOR.Core.Structures.STpoint, ByVal pen As System.Drawing.Pen) As System.Drawing.Point() Implements ICarSystem.DrawPoints
        Return Me._renderer.DrawPoints(Me.g, Me.CarSysBounds, pen, Me.RangeX, Me.RangeY, pointArray, False, Nothing, Nothing, False)
    End Function

    ''' <summary>
    ''' Delegates with a Nothing text, so the point is drawn without a label.
    ''' </summary>
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal pen As Pen) As System.Drawing.Point Implements ICarSystem.DrawPoint
        Return Me.DrawPoint(x, y, Nothing, pen)
    End Function
    ''' <summary>
    ''' Any label is drawn in the shared Font; the renderer receives the bounds and both ranges to
    ''' map x and y to pixels.
    ''' </summary>
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen) As System.Drawing.Point Implements ICarSystem.DrawPoint
        Return Me._renderer.DrawPoint(Me.g, pen, Me.CarSysBounds, Me.RangeX, Me.RangeY, x, y, text, Me.Font)
    End Function
    ''' <summary>
    ''' Same as the text overload, with a background color forwarded for the label.
    ''' </summary>
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen, ByVal backGroundColor As Color) As System.Drawing.Point Implements ICarSystem.DrawPoint
        Return Me._renderer.DrawPoint(Me.g, pen, Me.CarSysBounds, Me.RangeX, Me.RangeY, x, y, text, Me.Font, backGroundColor)
    End Function

    ''' <summary>
    ''' The endpoints are values on the axes, not pixels; the renderer maps them and returns the
    ''' resulting pixel points.
    ''' </summary>
    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal drawPen As Pen) As System.Drawing.Point() Implements ICarSystem.DrawLine
        Return Me._renderer.DrawLine(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, x1, y1, x2, y2)
    End Function

    ''' <summary>
    ''' xRange and yRange are value intervals that the renderer maps through the current bounds and
    ''' ranges, and it returns the resulting pixel rectangle.
    ''' </summary>
    Public Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal drawPen As Pen) As Rectangle Implements ICarSystem.DrawRectangle
        Return Me._renderer.DrawRectangle(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function
    ''' <summary>
    ''' Takes a Rectangle instead of two RangeF values; the renderer interprets it against the
    ''' current bounds and ranges.
    ''' </summary>
    Public Function FillRectangle(ByVal rect As Rectangle, ByVal brush As Brush) As Rectangle Implements ICarSystem.FillRectangle
        Return Me._renderer.FillRectangle(Me.g, brush, Me.CarSysBounds, Me.RangeX, Me.RangeY, rect)
    End Function
    Public Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal brush As Brush) As Rectangle Implements ICarSystem.FillRectangle
        Return Me._renderer.FillRectangle(Me.g, brush, Me.CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function

    ''' <summary>
    ''' The image is placed over the value intervals xRange and yRange, and the covered rectangle is
    ''' returned.
    ''' </summary>
    Public Overridable Function DrawImage(ByVal image As Bitmap, ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle Implements ICarSystem.DrawImage
        Return Me._renderer.DrawImage(Me.g, Me.CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange, image)
    End Function

    ''' <summary>
    ''' Gets no ranges, so its placement depends only on the bounds and the alignment passed in.
    ''' </summary>
    Public Function DrawLogo(ByVal logo As Bitmap, ByVal textAlign As ContentAlignment) As Rectangle Implements ICarSystem.DrawLogo
        Return Me._renderer.DrawLogo(Me.g, Me.CarSysBounds, logo, textAlign)
    End Function


    ''' <summary>
    ''' Draws the given grid values without recomputing them, which lets a caller reuse one grid
    ''' array for lines, labels and ticks.
    ''' </summary>
    Public Overridable Sub DrawGridsX(ByVal grids() As Double, ByVal drawPen As Pen) Implements ICarSystem.DrawGridsX
        Me._renderer.DrawGridsX(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, grids)
    End Sub
    Public Overridable Sub DrawGridsY(ByVal grids() As Double, ByVal drawPen As Pen) Implements ICarSystem.DrawGridsY
        Me._renderer.DrawGridsY(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, grids)
    End Sub

    ''' <summary>
    ''' Grid values are recomputed on each call by GetGridsX from the current range, bounds, font
    ''' and grid settings.
    ''' </summary>
    Public Overridable Sub DrawGridsX(ByVal drawPen As Pen) Implements ICarSystem.DrawGridsX
        Me._renderer.DrawGridsX(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.GetGridsX)
    End Sub
    Public Overridable Sub DrawGridsY(ByVal drawPen As Pen) Implements ICarSystem.DrawGridsY
        Me._renderer.DrawGridsY(Me.g, drawPen, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.GetGridsY)
    End Sub

    ''' <summary>
    ''' Converts the mouse position to axis values, not clamped to the range and optionally rounded,
    ''' and draws that point. It returns the renderer's Point for the control's mouse position, not
    ''' the drawn point.
    ''' </summary>
    Public Overridable Function DrawMousePoint(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMousePoint
        Dim p As OsiPointF = Me.GetMousePoint(control, , round)
        Me.DrawPoint(p.X, p.Y, drawPen)
        Return Me._renderer.GetMousePoint(control)
    End Function
    ''' <summary>
    ''' Draws a vertical line at the mouse's X value spanning RangeY and a horizontal line at its Y
    ''' value spanning RangeX. Both lines are given in value space, so they cross the full extent of
    ''' the ranges.
    ''' </summary>
    Public Overridable Function DrawMouseCross(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseCross
        Dim p As OsiPointF = Me.GetMousePoint(control, , round)
        Me.DrawLine(p.X, Me.RangeY.Max, p.X, Me.RangeY.Min, drawPen)
        Me.DrawLine(Me.RangeX.Min, p.Y, Me.RangeX.Max, p.Y, drawPen)
        Return Me._renderer.GetMousePoint(control)
    End Function
    ''' <summary>
    ''' Draws only the horizontal line, at the mouse's Y value from RangeX.Min to RangeX.Max.
    ''' </summary>
    Public Overridable Function DrawMouseXaxis(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseXaxis
        Dim p As OsiPointF = Me.GetMousePoint(control, , round)
        Me.DrawLine(Me.RangeX.Min, p.Y, Me.RangeX.Max, p.Y, drawPen)
        Return Me._renderer.GetMousePoint(control)
    End Function
    ''' <summary>
    ''' Draws only the vertical line, at the mouse's X value from RangeY.Max to RangeY.Min.
    ''' </summary>
    Public Overridable Function DrawMouseYaxis(ByVal control As System.Windows.Forms.Control, ByVal drawPen As System.Drawing.Pen, Optional ByVal round As Boolean = False) As System.Drawing.Point Implements ICarSystem.DrawMouseYaxis
        Dim p As OsiPointF = Me.GetMousePoint(control, , round)
        Me.DrawLine(p.X, Me.RangeY.Max, p.X, Me.RangeY.Min, drawPen)
        Return Me._renderer.GetMousePoint(control)
    End Function

    ''' <summary>
    ''' Defaults to black text on a transparent background.
    ''' </summary>
    Public Overridable Function DrawZoomNet(ByVal p1 As OsiPointF, ByVal p2 As OsiPointF) As Rectangle Implements ICarSystem.DrawZoomNet
        Return Me.DrawZoomNet(p1, p2, Color.Black, Color.Transparent)
    End Function
    Public Overridable Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point) As Rectangle Implements ICarSystem.DrawZoomPxl
        Return Me.DrawZoomPxl(p1, p2, Color.Black, Color.Transparent)
    End Function
    ''' <summary>
    ''' The Net variant takes points in value space and therefore passes the bounds and ranges. The
    ''' Pxl variant below passes only the two pixel points and the colors.
    ''' </summary>
    Public Overridable Function DrawZoomNet(ByVal p1 As OsiPointF, ByVal p2 As OsiPointF, ByVal textForeColor As Color, ByVal backColor As Color) As Rectangle Implements ICarSystem.DrawZoomNet
        Return Me._renderer.DrawZoomNet(Me.g, Me.CarSysBounds, Me.RangeX, Me.RangeY, p1, p2, textForeColor, backColor)
    End Function
    Public Overridable Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point, ByVal textForeColor As Color, ByVal backColor As Color) As Rectangle Implements ICarSystem.DrawZoomPxl
        Return Me._renderer.DrawZoomPxl(Me.g, p1, p2, textForeColor, backColor)
    End Function


    ''' <summary>
    ''' Centers the X title horizontally at the bottom of the bounds and returns the rectangle it
    ''' occupies, so a caller can reserve that space.
    ''' </summary>
    Public Overridable Function DrawTitleX() As Rectangle Implements ICarSystem.DrawTitleX
        Using brush As New System.Drawing.SolidBrush(Me.CarSysForeColor)
            Dim map As Rectangle
            ' The text is measured with TextRenderer in the shared Font, while the drawing uses
            ' Graphics.DrawString with the same font and rectangle.
            Dim size As Size = System.Windows.Forms.TextRenderer.MeasureText(Me.RangeXtext, Me.Font)
            With Me.CarSysBounds
                map.Size = size
                ' Worked example: with Left 0, Width 200 and text 51 pixels wide, (200 - 51) / 2 =
                ' 74.5, which CInt rounds half to even to 74. The top edge is Bottom minus the
                ' text height.
                map.Location = New Point(CInt(.Left + (.Width - size.Width) / 2), .Bottom - size.Height)
            End With
            Me.g.DrawString(Me.RangeXtext, Me.Font, brush, map)
            Return map
        End Using
    End Function
    ''' <summary>
    ''' Centers the Y title vertically along the left edge of the bounds and draws it rotated.
    ''' </summary>
    Public Overridable Function DrawTitleY() As Rectangle Implements ICarSystem.DrawTitleY
        Using brush As New System.Drawing.SolidBrush(Me.CarSysForeColor)
            Dim map As Rectangle
            Dim size As Size = System.Windows.Forms.TextRenderer.MeasureText(Me.RangeYtext, Me.Font)
            With Me.CarSysBounds
                ' Width and height are swapped because the text runs vertically after rotation.
                map.Size = New Size(size.Height, size.Width)
                ' The text width sets the vertical centering. For example, Top 0, Height 200 and
                ' text 60 wide give a top of 0 + (200 - 60) / 2 = 70.
                map.Location = New Point(.Left, CInt(.Top + (.Height - size.Width) / 2))
            End With
            ' Only map.Location goes to the rotated drawing call, at 270 degrees; the swapped size
            ' is only returned to the caller.
            DrawingEx.DrawRotatedString(Me.g, Me.RangeYtext, Me.Font, map.Location, brush, 270)
            Return map
        End Using
    End Function

#Region "overloaded"
    ''' <summary>
    ''' Fills with the stored back color, which the color overload may have changed earlier.
    ''' </summary>
    Public Overridable Sub DrawEmpty() Implements ICarSystem.DrawEmpty
        Me._renderer.DrawEmpty(Me.g, Me.CarSysBackColor, Me.CarSysBounds)
    End Sub
    ''' <summary>
    ''' The parameterless axis overloads use Pens.Black.
    ''' </summary>
    Public Overridable Sub DrawAxis() Implements ICarSystem.DrawAxis
        Me.DrawAxis(Pens.Black)
    End Sub
    Public Overridable Sub DrawAxisX() Implements ICarSystem.DrawAxisX
        Me.DrawAxisX(Pens.Black)
    End Sub
    Public Overridable Sub DrawAxisY() Implements ICarSystem.DrawAxisY
        Me.DrawAxisY(Pens.Black)
    End Sub
    ''' <summary>
    ''' Draws an unlabeled point with a black pen through the full DrawPoint overload.
    ''' </summary>
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double) As System.Drawing.Point Implements ICarSystem.DrawPoint
        Return Me.DrawPoint(x, y, Nothing, Pens.Black)
    End Function
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String) As System.Drawing.Point Implements ICarSystem.DrawPoint
        Return Me.DrawPoint(x, y, text, Pens.Black)
    End Function
    ''' <summary>
    ''' Uses a black pen; the result is still the renderer's pixel endpoints.
    ''' </summary>
    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As System.Drawing.Point() Implements ICarSystem.DrawLine
        Return Me.DrawLine(x1, y1, x2, y2, Pens.Black)
    End Function
    ''' <summary>
    ''' Gradient fill from startColor to endColor in the given direction over the value intervals;
    ''' it returns the pixel rectangle.
    ''' </summary>
    Public Overridable Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal startColor As Color, ByVal endColor As Color, ByVal linearGradientMode As Drawing.Drawing2D.LinearGradientMode) As Rectangle Implements ICarSystem.DrawZone
        Return Me._renderer.DrawZone(Me.g, startColor, endColor, linearGradientMode, Me.CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function
    Public Overridable Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal brush As Brush) As Rectangle Implements ICarSystem.DrawZone
        Return Me._renderer.DrawZone(Me.g, brush, Me.CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function
    ''' <summary>
    ''' Defaults to a solid black brush.
    ''' </summary>
    Public Overridable Function DrawZone(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle Implements ICarSystem.DrawZone
        Return Me.DrawZone(xRange, yRange, Brushes.Black)
    End Function

    ''' <summary>
    ''' The parameterless-pen and parameterless-brush rectangle overloads below default to black.
    ''' </summary>
    Public Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle Implements ICarSystem.DrawRectangle
        Return Me.DrawRectangle(xRange, yRange, Pens.Black)
    End Function
    Public Function FillRectangle(ByVal rect As Rectangle) As Rectangle Implements ICarSystem.FillRectangle
        Return Me.FillRectangle(rect, Brushes.Black)
    End Function
    Public Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle Implements ICarSystem.FillRectangle
        Return Me.FillRectangle(xRange, yRange, Brushes.Black)
    End Function

    ''' <summary>
    ''' Grid lines default to Pens.LightGray, and the grids are computed from the current settings.
    ''' </summary>
    Public Overridable Sub DrawGridsX() Implements ICarSystem.DrawGridsX
        Me.DrawGridsX(Pens.LightGray)
    End Sub
    Public Overridable Sub DrawGridsY() Implements ICarSystem.DrawGridsY
        Me.DrawGridsY(Pens.LightGray)
    End Sub
    ''' <summary>
    ''' Draws X grids first, then Y; each axis computes its own values.
    ''' </summary>
    Public Sub DrawGrids() Implements ICarSystem.DrawGrids
        Me.DrawGridsX()
        Me.DrawGridsY()
    End Sub
    ''' <summary>
    ''' The same grid values are drawn on both axes, so they have to lie within both RangeX and
    ''' RangeY to be meaningful on each.
    ''' </summary>
    Public Sub DrawGrids(ByVal grids() As Double, ByVal drawPen As Pen) Implements ICarSystem.DrawGrids
        Me.DrawGridsX(grids, drawPen)
        Me.DrawGridsY(grids, drawPen)
    End Sub
    ''' <summary>
    ''' The grids are computed per axis, but both axes use the one pen.
    ''' </summary>
    Public Sub DrawGrids(ByVal drawPen As Pen) Implements ICarSystem.DrawGrids
        Me.DrawGridsX(drawPen)
        Me.DrawGridsY(drawPen)
    End Sub
#End Region

    ''' <summary>
    ''' An InvalidOperationException is reported as handled without being passed on. Any other
    ''' exception goes to Basics.HandleException. Both paths return True.
    ''' </summary>
    Protected Overridable Function HandleException(ByVal sender As Object, ByVal ex As System.Exception) As Boolean
        If TypeOf ex Is System.InvalidOperationException Then Return True
        Core.Classes.Basics.HandleException(Me, ex)
        Return True
    End Function
    ''' <summary>
    ''' The interface member forwards to the Overridable method, so a derived override also handles
    ''' calls made through ICarSystem.
    ''' </summary>
    Private Function INTERFACEs_ICarSystem_HandleException(ByVal sender As Object, ByVal ex As System.Exception) As Boolean Implements INTERFACEs.ICarSystem.HandleException
        Return Me.HandleException(sender, ex)
    End Function


    ''' <summary>
    ''' The test runs in value space against RangeX and RangeY only; bounds and padding play no
    ''' part.
    ''' </summary>
    Public Overridable Function Contains(ByVal x As Double, ByVal y As Double) As Boolean Implements ICarSystem.Contains
        Return Me._renderer.Containts(Me.RangeX, Me.RangeY, x, y)
    End Function
    ''' <summary>
    ''' This is the OsiPointF form of the same value-space containment test.
    ''' </summary>
    Public Overridable Function Contains(ByVal p As OsiPointF) As Boolean Implements ICarSystem.Contains
        Return Me._renderer.Containts(Me.RangeX, Me.RangeY, p)
    End Function

#Region "Position, Value"


#Region "get"

#Region "axis"
    ''' <summary>
    ''' Maps an X value to a pixel position using the width and position of CarSysBounds and RangeX,
    ''' which already includes reversal and spread.
    ''' </summary>
    Public Overridable Function GetPositionX(ByVal value As Double) As Double Implements ICarSystem.GetPositionX
        Return Me._renderer.GetPositionX(Me.CarSysBounds, Me.RangeX, value)
    End Function
    ''' <summary>
    ''' Maps a Y value to a pixel position using CarSysBounds and RangeY, which is reversed when
    ''' RangeYreversed is set.
    ''' </summary>
    Public Overridable Function GetPositionY(ByVal value As Double) As Double Implements ICarSystem.GetPositionY
        Return Me._renderer.GetPositionY(Me.CarSysBounds, Me.RangeY, value)
    End Function
#End Region
    ''' <summary>
    ''' Maps the other way, from a pixel position to an X value, with the renderer's extra option
    ''' passed as False.
    ''' </summary>
    Public Overridable Function GetCarSysX(ByVal xPosition As Double) As Double Implements ICarSystem.GetCarSysX
        Return Me._renderer.GetCarSysX(Me.CarSysBounds, Me.RangeX, xPosition, False)
    End Function
    ''' <summary>
    ''' Maps a pixel position to a Y value with the same False option.
    ''' </summary>
    Public Overridable Function GetCarSysY(ByVal yPosition As Double) As Double Implements ICarSystem.GetCarSysY
        Return Me._renderer.GetCarSysY(Me.CarSysBounds, Me.RangeY, yPosition, False)
    End Function


    ''' <summary>
    ''' Uses RangeXgridUserStep, which is 0 while auto mode is on, so the renderer receives a zero
    ''' step in auto mode.
    ''' </summary>
    Public Function GetGridsX() As Double() Implements ICarSystem.GetGridsX
        Return Me.GetGridsX(Me.RangeXgridUserStep)
    End Function
    ''' <summary>
    ''' The template string is measured in the current font, and its width is passed with the pixel
    ''' width of the bounds. Changing the font, unit or display format therefore changes what
    ''' GetGrids receives. isDateAxis and the start date tell it whether to treat the axis as dates.
    ''' </summary>
    Public Function GetGridsX(ByVal griduserStep As Double) As Double() Implements ICarSystem.GetGridsX
        Dim textTemplate As String = Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto)
        Return Me._renderer.GetGrids(DALDATOR.Core.Enums.Axis.HorizontalX, Me.RangeX, Me.CarSysBounds.Width, System.Windows.Forms.TextRenderer.MeasureText(textTemplate, Me.Font).Width, Me.RangeXgridAuto, Me.RangeXgridCount, griduserStep, Me.isDateAxis(Enums.Axis.HorizontalX), Me.RangeXstartDate, 0)
    End Function
    ''' <summary>
    ''' Returns a single grid value rather than the array, from the same inputs minus the user step
    ''' and start date.
    ''' </summary>
    Public Function GetGridX() As Double Implements ICarSystem.GetGridX
        Dim textTemplate As String = Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto)
        Return Me._renderer.GetGrid(Enums.Axis.HorizontalX, Me.RangeX, Me.CarSysBounds.Width, System.Windows.Forms.TextRenderer.MeasureText(textTemplate, Me.Font).Width, Me.RangeXgridAuto, Me.RangeXgridCount, Me.isDateAxis(Enums.Axis.HorizontalX))
    End Function

    ''' <summary>
    ''' Only the X axis can be a date axis. Any other axis, or an X start date with zero ticks,
    ''' yields False. For example, after SetRangeXstartDate(New DateTime()) the result is False;
    ''' after any later date it is True.
    ''' </summary>
    Private ReadOnly Property isDateAxis(ByVal axis As Enums.Axis) As Boolean
        Get
            If (axis <> Enums.Axis.HorizontalX OrElse Me.RangeXstartDate.Ticks <= 0) Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Defaults the step to RangeYgridUserStep, which is 0 in auto mode.
    ''' </summary>
    Public Function GetGridsY() As Double() Implements ICarSystem.GetGridsY
        Return Me.GetGridsY(Me.RangeYgridUserStep)
    End Function
    ''' <summary>
    ''' For Y, the template's measured height and the bounds' height are passed, not widths, because
    ''' labels stack vertically. isDateAxis always returns False for this axis.
    ''' </summary>
    Public Function GetGridsY(ByVal griduserStep As Double) As Double() Implements ICarSystem.GetGridsY
        Dim textTemplate As String = Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto)
        Return Me._renderer.GetGrids(Enums.Axis.VerticalY, Me.RangeY, Me.CarSysBounds.Height, System.Windows.Forms.TextRenderer.MeasureText(textTemplate, Me.Font).Height, Me.RangeYgridAuto, Me.RangeYgridCount, griduserStep, Me.isDateAxis(Enums.Axis.VerticalY), Me.RangeYstartDate, 0)
    End Function
    ''' <summary>
    ''' Single Y grid value from the measured template height, bounds height, count and auto flag.
    ''' </summary>
    Public Function GetGridY() As Double Implements ICarSystem.GetGridY
        Dim textTemplate As String = Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto)
        Return Me._renderer.GetGrid(Enums.Axis.VerticalY, Me.RangeY, Me.CarSysBounds.Height, System.Windows.Forms.TextRenderer.MeasureText(textTemplate, Me.Font).Height, Me.RangeYgridAuto, Me.RangeYgridCount, Me.isDateAxis(Enums.Axis.VerticalY))
    End Function

    ''' <summary>
    ''' Both options default to False, so out-of-range positions are returned unclamped unless the
    ''' caller asks for limiting.
    ''' </summary>
    Public Function GetMousePoint(ByVal control As Windows.Forms.Control, Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As DALDATOR.Core.Structures.OsiPointF Implements ICarSystem.GetMousePoint
        Return Me._renderer.GetMousePoint(control, Me.CarSysBounds, Me.RangeX, Me.RangeY, limitIfOutOfRange, round)
    End Function

#End Region
#End Region

#End Region

#Region "set / setAfter"
    ''' <summary>
    ''' Any value that is not a CarSystemRenderer, including Nothing, is ignored without error, so
    ''' this method never clears the renderer. The previous renderer is not disposed here.
    ''' </summary>
    Public Overridable Sub SetRenderer(ByVal value As Object) Implements ICarSystem.SetRenderer
        If TypeOf value Is CarSystemRenderer = False Then Exit Sub
        Me._renderer = value
    End Sub


    ''' <summary>
    ''' Stores the Graphics that each later drawing call paints through; it can be swapped between
    ''' paints.
    ''' </summary>
    Public Overridable Sub SetGraphics(ByVal g As Graphics) Implements ICarSystem.SetGraphics
        Me._g = g
    End Sub
    Public Overridable Sub SetClipBackColor(ByVal value As Color) Implements ICarSystem.SetClipBackColor
        Me._ClipBackColor = value
    End Sub


    ''' <summary>
    ''' Stored as given, but CarSysBounds reads it only while AutoSize is False.
    ''' </summary>
    Public Overridable Sub SetCarSysBounds(ByVal value As Rectangle) Implements ICarSystem.SetCarSysBounds
        Me._carSysBounds = value
    End Sub
    ''' <summary>
    ''' Removed from the selected rectangle on every CarSysBounds read; the result is clamped so
    ''' neither side goes below 0.
    ''' </summary>
    Public Overridable Sub SetCarSysPadding(ByVal value As System.Windows.Forms.Padding) Implements ICarSystem.SetCarSysPadding
        Me._carSysPadding = value
    End Sub

    ''' <summary>
    ''' Setting 0 while the raw user step is also 0 turns RangeXgridAuto on, whatever the stored
    ''' flag says.
    ''' </summary>
    Public Overridable Sub SetRangeXgridCount(ByVal value As Integer) Implements ICarSystem.SetRangeXgridCount
        Me._rangeXgridCount = value
    End Sub
    Public Overridable Sub SetRangeXtext(ByVal value As String) Implements ICarSystem.SetRangeXtext
        Me._rangeXtext = value
    End Sub
    ''' <summary>
    ''' Compares against the raw stored range, not the reversed view that RangeY returns, and
    ''' returns False when nothing changes. Unlike SetRangeX, no spread is involved.
    ''' </summary>
    Public Overridable Function SetRangeY(ByVal value As RangeF) As Boolean Implements ICarSystem.SetRangeY
        If (Me._rangeY = value) Then Return False
        Me._rangeY = value
        Return True
    End Function
    Public Overridable Sub SetRangeYtext(ByVal value As String) Implements ICarSystem.SetRangeYtext
        Me._rangeYtext = value
    End Sub

    Public Overridable Sub SetCarSysBackColor(ByVal value As Color) Implements ICarSystem.SetCarSysBackColor
        Me._carSysBackColor = value
    End Sub
    Public Overridable Sub SetCarSysForeColor(ByVal value As Color) Implements ICarSystem.SetCarSysForeColor
        Me._carSysForeColor = value
    End Sub
    ''' <summary>
    ''' Replaces the font reference that is used for measuring and drawing text. The previous font
    ''' is left as it is.
    ''' </summary>
    Public Overridable Sub SetFont(ByVal value As Font) Implements ICarSystem.SetFont
        Me._Font = value
    End Sub
    ''' <summary>
    ''' Switches CarSysBounds between the clip rectangle and the explicit bounds.
    ''' </summary>
    Public Overridable Sub SetAutoSize(ByVal value As Boolean) Implements ICarSystem.SetAutoSize
        If (Me._autoSize = value) Then Exit Sub
        Me._autoSize = value
    End Sub

    ''' <summary>
    ''' Returns True only when the unit changes; Nothing and "" compare as equal here.
    ''' </summary>
    Public Overridable Function SetRangeXunit(ByVal value As String) As Boolean Implements ICarSystem.SetRangeXunit
        Dim u As Boolean = (Me._rangeXunit <> value)
        Me._rangeXunit = value
        Return u
    End Function
    Public Overridable Function SetRangeYunit(ByVal value As String) As Boolean Implements ICarSystem.SetRangeYunit
        Dim u As Boolean = (Me._rangeYunit <> value)
        Me._rangeYunit = value
        Return u
    End Function

    ''' <summary>
    ''' Stored as given; RangeXgridUserStep still reads back 0 while auto mode is on.
    ''' </summary>
    Public Overridable Sub SetRangeXgridUserStep(ByVal value As Double) Implements ICarSystem.SetRangeXgridUserStep
        Me._rangeXgridUserStep = value
    End Sub
    Public Overridable Sub SetRangeYgridUserStep(ByVal value As Double) Implements ICarSystem.SetRangeYgridUserStep
        Me._rangeYgridUserStep = value
    End Sub

    Public Overridable Sub SetRangeXbackColor(ByVal value As Color) Implements INTERFACEs.IScaling.SetRangeXbackColor
        Me._rangeXbackColor = value
    End Sub
    Public Overridable Sub SetRangeYbackColor(ByVal value As Color) Implements INTERFACEs.IScaling.SetRangeYbackColor
        Me._rangeYbackColor = value
    End Sub

    ''' <summary>
    ''' A start date with more than zero ticks turns the X axis into a date axis for the grid
    ''' calculations.
    ''' </summary>
    Public Overridable Sub SetRangeXstartDate(ByVal value As DateTime) Implements INTERFACEs.IScaling.SetRangeXstartDate
        Me._rangeXstartDate = value
    End Sub
    ''' <summary>
    ''' Stored and passed along, but it never makes the Y axis a date axis.
    ''' </summary>
    Public Overridable Sub SetRangeYstartDate(ByVal value As DateTime) Implements INTERFACEs.IScaling.SetRangeYstartDate
        Me._rangeYstartDate = value
    End Sub

#End Region

#Region "others"

    'image
    ''' <summary>
    ''' image is Bitmap
    ''' </summary>
    Public Function CreateTransparentImage(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16) As Bitmap Implements ICarSystem.CreateTransparentImage
        ' The UInt16 arguments cap each side at 65535, and a side of 0 makes the Bitmap
        ' constructor throw ArgumentException. This constructor creates a 32bppArgb bitmap, which
        ' the caller owns and must dispose.
        Dim myImage As New System.Drawing.Bitmap(imageWidth, imageHeight)
        Return myImage
    End Function


#End Region

#Region "implementations"
#Region "ICarSystem"

    ''' <summary>
    ''' Returns the stored range passed through Reverse when RangeYreversed is set; reversal never
    ''' changes the stored field itself.
    ''' </summary>
    Public Overridable ReadOnly Property RangeY() As DALDATOR.Core.Structures.RangeF Implements ICarSystem.RangeY
        Get
            If (Me.RangeYreversed = True) Then Return (Me._rangeY).Reverse
            Return Me._rangeY
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYbackColor() As System.Drawing.Color Implements ICarSystem.RangeYbackColor
        Get
            Return Me._rangeYbackColor
        End Get
    End Property
    ''' <summary>
    ''' Example: with a raw count of 5 and a nonzero user step, this returns 5 if the stored auto
    ''' flag is False and 0 if it is True. With a raw count and step of 0 it returns 0.
    ''' </summary>
    Public Overridable ReadOnly Property RangeYgridCount() As Integer Implements ICarSystem.RangeYgridCount
        Get
            If Me.RangeYgridAuto = True Then Return 0
            Return Me._rangeYgridCount
        End Get
    End Property
    ''' <summary>
    ''' Reads back 0 in auto mode, which is the step GetGridsY then passes to the renderer.
    ''' </summary>
    Public Overridable ReadOnly Property RangeYgridUserStep() As Double Implements ICarSystem.RangeYgridUserStep
        Get
            If Me.RangeYgridAuto = True Then Return 0
            Return Me._rangeYgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' Example: with a raw count of 0 and a step of 0 this is True even if the stored flag is
    ''' False. With a count of 4, the stored flag decides.
    ''' </summary>
    Public Overridable Property RangeYgridAuto() As Boolean Implements ICarSystem.RangeYgridAuto
        Get
            If (Me._rangeYgridCount = 0 AndAlso Me._rangeYgridUserStep = 0) Then Return True
            Return Me._rangeYgridAuto
        End Get
        Set(ByVal value As Boolean)
            Me.SetRangeYgridAuto(value)
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when the stored flag changes. The flag has no visible effect while the raw
    ''' count and step are both zero.
    ''' </summary>
    Public Overridable Function SetRangeYgridAuto(ByVal value As Boolean) As Boolean Implements ICarSystem.SetRangeYgridAuto
        Dim u As Boolean = (Me._rangeYgridAuto <> value)
        Me._rangeYgridAuto = value
        Return u
    End Function

    Public Overridable ReadOnly Property RangeYstartDate() As DateTime Implements ICarSystem.RangeYstartDate
        Get
            Return Me._rangeYstartDate
        End Get
    End Property

    Public Overridable ReadOnly Property RangeYtext() As String Implements ICarSystem.RangeYtext
        Get
            Return Me._rangeYtext
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYtextAlign() As System.Drawing.ContentAlignment Implements ICarSystem.RangeYtextAlign
        Get
            Return Me._rangeYtextAlign
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYticksOption() As DALDATOR.Core.Enums.ScalingTickOption Implements ICarSystem.RangeYticksOption
        Get
            Return Me._rangeYticksOption
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYunit() As String Implements ICarSystem.RangeYunit
        Get
            Return Me._rangeYunit
        End Get
    End Property


    Public Overridable ReadOnly Property g() As System.Drawing.Graphics Implements ICarSystem.g
        Get
            Return Me._g
        End Get
    End Property
    Public Overridable ReadOnly Property ClipBackColor() As System.Drawing.Color Implements ICarSystem.ClipBackColor
        Get
            Return Me._ClipBackColor
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read. AutoSize selects ClipRectangle, otherwise _carSysBounds, and the
    ''' renderer shrinks the result by CarSysPadding. Each drawing and conversion call goes through
    ''' here, so a change to AutoSize, the clip rectangle or the padding takes effect at the next
    ''' call.
    ''' </summary>
    Public Overridable ReadOnly Property CarSysBounds() As System.Drawing.Rectangle Implements ICarSystem.CarSysBounds
        Get
            Dim r As Rectangle = Me._renderer.GetRectangleFromPadding(CType(IIf(Me.AutoSize, Me.ClipRectangle, Me._carSysBounds), Rectangle), Me.CarSysPadding)
            ' A padding larger than the rectangle could leave a negative size. For example, a
            ' width of -20 is raised to 0, which leaves the renderer an empty area instead of a
            ' negative one.
            If (r.Width < 0) Then r.Width = 0
            If (r.Height < 0) Then r.Height = 0
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Setting 0 while the raw Y step is also 0 makes RangeYgridAuto report True.
    ''' </summary>
    Public Overridable Sub SetRangeYgridCount(ByVal value As Integer) Implements ICarSystem.SetRangeYgridCount
        Me._rangeYgridCount = value
    End Sub

    Public Overridable ReadOnly Property CarSysPadding() As System.Windows.Forms.Padding Implements ICarSystem.CarSysPadding
        Get
            Return Me._carSysPadding
        End Get
    End Property
    Public Overridable ReadOnly Property CarSysBackColor() As System.Drawing.Color Implements ICarSystem.CarSysBackColor
        Get
            Return Me._carSysBackColor
        End Get
    End Property
    Public Overridable ReadOnly Property CarSysForeColor() As System.Drawing.Color Implements ICarSystem.CarSysForeColor
        Get
            Return Me._carSysForeColor
        End Get
    End Property
    Public Overridable ReadOnly Property Font() As System.Drawing.Font Implements ICarSystem.Font
        Get
            Return Me._Font
        End Get
    End Property
    Public Overridable ReadOnly Property AutoSize() As Boolean Implements ICarSystem.AutoSize
        Get
            Return Me._autoSize
        End Get
    End Property

    ''' <summary>
    ''' Typed as Object to match the interface. SetRenderer accepts only CarSystemRenderer
    ''' instances, but Dispose can leave this as Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property Renderer() As Object Implements ICarSystem.Renderer
        Get
            Return Me._renderer
        End Get
    End Property

    ''' <summary>
    ''' Builds a new ScalingData on each read from the public getters, so the values follow their
    ''' rules: count and step are 0 in auto mode, the range carries reversal and spread, and the
    ''' fore color is the shared CarSysForeColor.
    ''' </summary>
    Public Overridable ReadOnly Property RangeXdata() As Core.Structures.ScalingData Implements Core.INTERFACEs.ICarSystem.RangeXdata
        Get
            Return New Core.Structures.ScalingData(0, Me.RangeX, Me.RangeX, Me.RangeXunit, Me.RangeXgridCount, Me.RangeXgridUserStep, Me.RangeXforeColor, Me.RangeXbackColor, Me.RangeXstartDate, Me.RangeXreversed, Me.RangeXtextAlign, Me.RangeXticksOption, Me.RangeXtext, Me.RangeXdisplayFormat, False)
        End Get
    End Property
    Public Overloads Sub SetRangeXdata(ByVal value As Core.Structures.ScalingData) Implements Core.INTERFACEs.ICarSystem.SetRangeXdata

    End Sub
    Public Overloads Sub SetRangeYdata(ByVal value As Core.Structures.ScalingData) Implements Core.INTERFACEs.ICarSystem.SetRangeYdata

    End Sub
    Public Sub CopyRangeDataFromCarSystemImpl(ByVal carSystemImpl As Core.INTERFACEs.ICarSystem) Implements Core.INTERFACEs.ICarSystem.CopyRangeDataFromCarSystemImpl

    End Sub
    ''' <summary>
    ''' This is the Y snapshot, built by the same rules, with the range reversed when RangeYreversed
    ''' is set.
    ''' </summary>
    Public Overridable ReadOnly Property RangeYdata() As Core.Structures.ScalingData Implements Core.INTERFACEs.ICarSystem.RangeYdata
        Get
            Return New Core.Structures.ScalingData(0, Me.RangeY, Me.RangeY, Me.RangeYunit, Me.RangeYgridCount, Me.RangeYgridUserStep, Me.RangeYforeColor, Me.RangeYbackColor, Me.RangeYstartDate, Me.RangeYreversed, Me.RangeYtextAlign, Me.RangeYticksOption, Me.RangeYtext, Me.RangeYdisplayFormat, False)
        End Get
    End Property

    ''' <summary>
    ''' Changes only what RangeX reports. The stored range stays as set.
    ''' </summary>
    Public Overridable Sub SetRangeXreversed(ByVal value As Boolean) Implements Core.INTERFACEs.ICarSystem.SetRangeXreversed
        Me._RangeXreversed = value
    End Sub
    Public Overridable Sub SetRangeYreversed(ByVal value As Boolean) Implements Core.INTERFACEs.ICarSystem.SetRangeYreversed
        Me._RangeYreversed = value
    End Sub

    ''' <summary>
    ''' Reversal flags consulted by the RangeX and RangeY getters and copied into the ScalingData
    ''' snapshots.
    ''' </summary>
    Private _RangeXreversed As Boolean
    Private _RangeYreversed As Boolean

    Public ReadOnly Property RangeXreversed() As Boolean Implements Core.INTERFACEs.ICarSystem.RangeXreversed
        Get
            Return Me._RangeXreversed
        End Get
    End Property
    Public ReadOnly Property RangeYreversed() As Boolean Implements Core.INTERFACEs.ICarSystem.RangeYreversed
        Get
            Return Me._RangeYreversed
        End Get
    End Property

    ' Scaling constructor
    Public Sub CreateInstanceScaling()

        ' Ticks start disabled (eNone) and label text starts centered. The tick and scaling
        ' overloads without explicit options use these stored values.
        Me.SetRangeXticksOption(Enums.ScalingTickOption.eNone)
        Me.SetRangeYticksOption(Enums.ScalingTickOption.eNone)

        Me.SetRangeXtextAlign(ContentAlignment.MiddleCenter)
        Me.SetRangeYtextAlign(ContentAlignment.MiddleCenter)

    End Sub

    ''' <summary>
    ''' Stored for the tick methods that take no option; DrawRangeXticks with an option overwrites
    ''' it.
    ''' </summary>
    Public Overridable Sub SetRangeXticksOption(ByVal value As DALDATOR.Core.Enums.ScalingTickOption) Implements ICarSystem.SetRangeXticksOption
        Me._rangeXticksOption = value
    End Sub
    Public Overridable Sub SetRangeYticksOption(ByVal value As DALDATOR.Core.Enums.ScalingTickOption) Implements ICarSystem.SetRangeYticksOption
        Me._rangeYticksOption = value
    End Sub
    Public Overridable Sub SetRangeXtextAlign(ByVal value As System.Drawing.ContentAlignment) Implements ICarSystem.SetRangeXtextAlign
        Me._rangeXtextAlign = value
    End Sub
    Public Overridable Sub SetRangeYtextAlign(ByVal value As System.Drawing.ContentAlignment) Implements ICarSystem.SetRangeYtextAlign
        Me._rangeYtextAlign = value
    End Sub


    ''' <summary>
    ''' Uses the shared fore color and the stored X alignment, plus the stored back color further
    ''' down the chain.
    ''' </summary>
    Public Overridable Sub DrawRangeXscaling() Implements ICarSystem.DrawRangeXscaling
        Me.DrawRangeXscaling(Me.CarSysForeColor, Me.RangeXtextAlign)
    End Sub
    Public Overridable Sub DrawRangeYscaling() Implements ICarSystem.DrawRangeYscaling
        Me.DrawRangeYscaling(Me.CarSysForeColor, Me.RangeYtextAlign)
    End Sub

    ''' <summary>
    ''' Each shorter overload fills in a stored value and passes on to the next, ending at the
    ''' overload with an explicit grid array.
    ''' </summary>
    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color, ByVal textAlign As ContentAlignment) Implements ICarSystem.DrawRangeXscaling
        Me.DrawRangeXscaling(textForeColor, Me.RangeXbackColor, textAlign)
    End Sub


    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color) Implements INTERFACEs.ICarSystem.DrawRangeXscaling
        Me.DrawRangeXscaling(textForeColor, Me.RangeXbackColor, Me.RangeXtextAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements INTERFACEs.ICarSystem.DrawRangeXscaling
        Me.DrawRangeXscaling(Me.GetGridsX, textForeColor, backColor, textAlign)
    End Sub

    ''' <summary>
    ''' The fore color, X back color and alignment are written into the shared state before drawing.
    ''' They persist for later default calls, and because fore color is shared, titles and Y scaling
    ''' also pick up the new color.
    ''' </summary>
    Public Overridable Sub DrawRangeXscaling(ByVal grids() As Double, ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements INTERFACEs.ICarSystem.DrawRangeXscaling
        Me.SetCarSysForeColor(textForeColor)
        Me.SetRangeXbackColor(backColor)
        Me.SetRangeXtextAlign(textAlign)
        ' The same template drives the label rectangles and the DrawScaling call, so label sizing
        ' and label text agree.
        Dim template As String = Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto)
        ' The label rectangles come from GetRangeXlabelsRectArray for these same grids, so the
        ' grids passed here should be the ones the labels were laid out for.
        Me._renderer.DrawScaling(Me.g, Me.CarSysBounds, Enums.Axis.HorizontalX, textForeColor, backColor, textAlign, Me.GetRangeXlabelsRectArray(grids, template), grids, 0, Me.RangeXunit, Me.Font, Me.RangeX, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto)
    End Sub


    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color, ByVal textAlign As ContentAlignment) Implements INTERFACEs.ICarSystem.DrawRangeYscaling
        Me.DrawRangeYscaling(textForeColor, Me.RangeYbackColor, textAlign)
    End Sub
    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color) Implements INTERFACEs.ICarSystem.DrawRangeYscaling
        Me.DrawRangeYscaling(textForeColor, Me.RangeYbackColor, Me.RangeYtextAlign)
    End Sub

    ''' <summary>
    ''' This fills in the grids from GetGridsY, so the labels follow the current Y auto, count and
    ''' step settings.
    ''' </summary>
    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements INTERFACEs.ICarSystem.DrawRangeYscaling
        Me.DrawRangeYscaling(Me.GetGridsY, textForeColor, backColor, textAlign)
    End Sub

    ''' <summary>
    ''' This mirrors the X version for the vertical axis, including writing the shared fore color.
    ''' </summary>
    Public Overridable Sub DrawRangeYscaling(ByVal grids() As Double, ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements INTERFACEs.ICarSystem.DrawRangeYscaling
        Me.SetCarSysForeColor(textForeColor)
        Me.SetRangeYbackColor(backColor)
        Me.SetRangeYtextAlign(textAlign)
        Dim template As String = Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto)
        Me._renderer.DrawScaling(Me.g, Me.CarSysBounds, Enums.Axis.VerticalY, textForeColor, backColor, textAlign, Me.GetRangeYlabelsRectArray(grids, template), grids, 0, Me.RangeYunit, Me.Font, Me.RangeY, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto)
    End Sub


    ''' <summary>
    ''' Uses the stored tick option and grids computed at call time.
    ''' </summary>
    Public Overridable Sub DrawRangeXticks(ByVal color As Color) Implements INTERFACEs.ICarSystem.DrawRangeXticks
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeXticksRectArray)
    End Sub
    ''' <summary>
    ''' Stores the option first and then reads it back through the parameterless
    ''' GetRangeXticksRectArray, so the order of the two steps matters.
    ''' </summary>
    Public Overridable Sub DrawRangeXticks(ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements INTERFACEs.ICarSystem.DrawRangeXticks
        Me.SetRangeXticksOption(tickOption)
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeXticksRectArray)
    End Sub
    ''' <summary>
    ''' Stores the option but also passes it directly, together with the caller's grids.
    ''' </summary>
    Public Overridable Sub DrawRangeXticks(ByVal grids() As Double, ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements INTERFACEs.ICarSystem.DrawRangeXticks
        Me.SetRangeXticksOption(tickOption)
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeXticksRectArray(grids, tickOption))
    End Sub

    ''' <summary>
    ''' Draws Y ticks with the stored option and computed Y grids.
    ''' </summary>
    Public Overridable Sub DrawRangeYticks(ByVal color As Color) Implements INTERFACEs.ICarSystem.DrawRangeYticks
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeYticksRectArray)
    End Sub
    ''' <summary>
    ''' Stores the option and then reads it back through the parameterless overload, the same way
    ''' the X version does.
    ''' </summary>
    Public Overridable Sub DrawRangeYticks(ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements INTERFACEs.ICarSystem.DrawRangeYticks
        Me.SetRangeYticksOption(tickOption)
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeYticksRectArray)
    End Sub
    Public Overridable Sub DrawRangeYticks(ByVal grids() As Double, ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements INTERFACEs.ICarSystem.DrawRangeYticks
        Me.SetRangeYticksOption(tickOption)
        Me._renderer.DrawTicks(Me.g, color, Me.GetRangeYticksRectArray(grids, tickOption))
    End Sub

    ''' <summary>
    ''' The renderer receives both ranges and the bounds, so it can lay out X labels relative to the
    ''' Y range as well.
    ''' </summary>
    Protected Overridable Function GetRangeXlabelsRectArray(ByVal grids() As Double, ByVal textTemplate As String) As Rectangle() Implements INTERFACEs.IScaling.GetRangeXlabelsRectArray
        Return Me._renderer.GetLabels(Enums.Axis.HorizontalX,
                                      Me.CarSysBounds, Me.RangeX, Me.RangeY, grids, textTemplate, Me.Font, False)
    End Function
    ''' <summary>
    ''' Computes the grids and the template at call time; they match what DrawRangeXscaling uses
    ''' when called without grids.
    ''' </summary>
    Public Overridable Function GetRangeXlabelsRectArray() As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeXlabelsRectArray


        Return Me.GetRangeXlabelsRectArray(Me.GetGridsX, Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto))
    End Function

    ''' <summary>
    ''' This is the Y counterpart, with both ranges and the bounds passed to the renderer.
    ''' </summary>
    Protected Overridable Function GetRangeYlabelsRectArray(ByVal grids() As Double, ByVal textTemplate As String) As Rectangle() Implements INTERFACEs.IScaling.GetRangeYlabelsRectArray
        Return Me._renderer.GetLabels(Enums.Axis.VerticalY, Me.CarSysBounds, Me.RangeX, Me.RangeY, grids, textTemplate, Me.Font, False)
    End Function
    Public Overridable Function GetRangeYlabelsRectArray() As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeYlabelsRectArray
        Return Me.GetRangeYlabelsRectArray(Me.GetGridsY, Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto))
    End Function

    ''' <summary>
    ''' Rectangle for one Y label sized from the current template and font, with offset 0.
    ''' </summary>
    Public Overridable Function GetRangeYlabelRect() As Rectangle Implements INTERFACEs.ICarSystem.GetRangeYlabelRect
        Return Me._renderer.GetLabelRect(Enums.Axis.VerticalY, Me.CarSysBounds, Me.RangeY, Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto), Me.Font, 0, False)
    End Function

    ''' <summary>
    ''' minSize goes to the renderer together with the measured template, which lets a caller keep X
    ''' labels at least that large.
    ''' </summary>
    Public Overridable Function GetRangeXlabelSize(ByVal minSize As Size) As Size Implements INTERFACEs.ICarSystem.GetRangeXlabelSize
        Return Me._renderer.GetLabelSize(Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto), Me.Font, minSize)
    End Function
    Public Overridable Function GetRangeYlabelSize(ByVal minSize As Size) As Size Implements INTERFACEs.ICarSystem.GetRangeYlabelSize
        Return Me._renderer.GetLabelSize(Me._renderer.GetTextTemplate(Me.RangeY, Me.RangeYunit, Me.RangeYstartDate, Me.RangeYdisplayFormat, Me.RangeYgridAuto), Me.Font, minSize)
    End Function
    ''' <summary>
    ''' Rectangle for one X label, built the same way as the Y version.
    ''' </summary>
    Public Overridable Function GetRangeXlabelRect() As Rectangle Implements INTERFACEs.ICarSystem.GetRangeXlabelRect
        Return Me._renderer.GetLabelRect(Enums.Axis.HorizontalX, Me.CarSysBounds, Me.RangeX, Me._renderer.GetTextTemplate(Me.RangeX, Me.RangeXunit, Me.RangeXstartDate, Me.RangeXdisplayFormat, Me.RangeXgridAuto), Me.Font, 0, False)
    End Function

    ''' <summary>
    ''' Computes X grids at call time and uses the stored tick option.
    ''' </summary>
    Public Overridable Function GetRangeXticksRectArray() As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeXticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.HorizontalX, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeXticksOption, Me.GetGridsX())
    End Function
    Public Overridable Function GetRangeXticksRectArray(ByVal grids() As Double) As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeXticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.HorizontalX, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeXticksOption, grids)
    End Function
    ''' <summary>
    ''' The explicit tickOption overrides the stored one for this call only; nothing is stored.
    ''' </summary>
    Public Overridable Function GetRangeXticksRectArray(ByVal grids() As Double, ByVal tickOption As ScalingTickOption) As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeXticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.HorizontalX, Me.CarSysBounds, Me.RangeX, Me.RangeY, tickOption, grids)
    End Function

    ''' <summary>
    ''' This is the Y counterpart, with Y grids computed at call time and the stored Y tick option.
    ''' </summary>
    Public Overridable Function GetRangeYticksRectArray() As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeYticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.VerticalY, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeYticksOption, Me.GetGridsY())
    End Function
    Public Overridable Function GetRangeYticksRectArray(ByVal grids() As Double) As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeYticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.VerticalY, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeYticksOption, grids)
    End Function
    Public Overridable Function GetRangeYticksRectArray(ByVal grids() As Double, ByVal tickOption As ScalingTickOption) As Rectangle() Implements INTERFACEs.ICarSystem.GetRangeYticksRectArray
        Return Me._renderer.GetTicks(Enums.Axis.VerticalY, Me.CarSysBounds, Me.RangeX, Me.RangeY, tickOption, grids)
    End Function


#End Region

#End Region

#Region "RangeXY"

#Region "Range"

    ''' <summary>
    ''' Converted to RangeF through RoundF and then handled exactly like the RangeF overload, so the
    ''' spread applies.
    ''' </summary>
    Public Overridable Function SetRangeX(ByVal value As DALDATOR.Core.Structures.Range) As Boolean Implements INTERFACEs.ICarSystem.SetRangeX
        Return Me.SetRangeX(value.RoundF)
    End Function
    ''' <summary>
    ''' Converted with RoundF and stored through SetRangeY(RangeF), so the equality check and the
    ''' False return on no change apply.
    ''' </summary>
    Public Overridable Function SetRangeY(ByVal value As DALDATOR.Core.Structures.Range) As Boolean Implements INTERFACEs.ICarSystem.SetRangeY
        Return Me.SetRangeY(value.RoundF)
    End Function
    Public Overridable Function SetRangeX(ByVal value As DALDATOR.Core.Structures.RangeF) As Boolean Implements INTERFACEs.ICarSystem.SetRangeX
        ' This early return compares the incoming range, with the spread subtracted, against the
        ' stored field.
        If (Me._rangeX = value - Me.RangeXspread) Then Return False
        ' The stored field holds the range minus the spread, and the RangeX getter adds the spread
        ' back. With reversal off and the spread unchanged, a value read from RangeX and passed
        ' back here compares equal and returns False.
        value -= Me.RangeXspread
        Me._rangeX = value
        Return True
    End Function


#Region "core"
    ''' <summary>
    ''' The result is the stored range, reversed when RangeXreversed is set, with the spread added
    ''' afterwards.
    ''' </summary>
    Public Overridable ReadOnly Property RangeX() As DALDATOR.Core.Structures.RangeF Implements ICarSystem.RangeX
        Get
            Try
                If (Me.RangeXreversed = True) Then Return (Me._rangeX).Reverse
                Return Me._rangeX
            Finally
                ' In VB, Return stores into the property's return variable. This assignment in
                ' Finally then updates that variable, so the spread is added after any reversal.
                RangeX += Me.RangeXspread
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Changing the spread shifts what RangeX reports without touching the stored range.
    ''' </summary>
    Public Overridable Property RangeXspread() As RangeF Implements ICarSystem.RangeXspread
        Get
            Return _rangeXspread
        End Get
        Set(ByVal value As RangeF)
            Me.SetRangeXspread(value)
        End Set
    End Property
    ''' <summary>
    ''' SetRangeX subtracts the spread in effect when it is called. Changing the spread afterwards
    ''' changes what RangeX reports, so set the spread before the range when both change.
    ''' </summary>
    Public Overridable Sub SetRangeXspread(ByVal value As RangeF) Implements ICarSystem.SetRangeXspread
        _rangeXspread = value
    End Sub
    Private _rangeXspread As RangeF

#End Region


#End Region

#End Region

#Region "DrawArea"

    Public Sub SetDrawArea(value As Core.INTERFACEs.IDrawAreaBase) Implements Core.INTERFACEs.ICarSystem.SetDrawArea

    End Sub
    Public ReadOnly Property DrawArea() As Core.INTERFACEs.IDrawAreaBase Implements Core.INTERFACEs.ICarSystem.DrawArea
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region "ScalingData"

    ''' <summary>
    ''' There is no per-axis fore color: both axes report the shared CarSysForeColor.
    ''' </summary>
    Public Overridable ReadOnly Property RangeXforeColor() As System.Drawing.Color Implements ICarSystem.RangeXforeColor
        Get
            Return _carSysForeColor
        End Get
    End Property
    Public Overridable ReadOnly Property RangeYforeColor() As System.Drawing.Color Implements ICarSystem.RangeYforeColor
        Get
            Return _carSysForeColor
        End Get
    End Property

    Public Overridable ReadOnly Property RangeXbackColor() As System.Drawing.Color Implements ICarSystem.RangeXbackColor
        Get
            Return Me._rangeXbackColor
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 in auto mode, otherwise the raw count. For example, a raw count of 6 with the auto
    ''' flag off reads back as 6.
    ''' </summary>
    Public Overridable ReadOnly Property RangeXgridCount() As Integer Implements ICarSystem.RangeXgridCount
        Get
            If Me.RangeXgridAuto = True Then Return 0
            Return Me._rangeXgridCount
        End Get
    End Property
    ''' <summary>
    ''' Reads back 0 in auto mode, which is what the parameterless GetGridsX hands on.
    ''' </summary>
    Public Overridable ReadOnly Property RangeXgridUserStep() As Double Implements ICarSystem.RangeXgridUserStep
        Get
            If Me.RangeXgridAuto = True Then Return 0
            Return Me._rangeXgridUserStep
        End Get
    End Property

    ''' <summary>
    ''' Example: with a raw count of 0 and a step of 0 this is True regardless of the stored flag.
    ''' With a step of 2.5, the stored flag decides.
    ''' </summary>
    Public Overridable Property RangeXgridAuto() As Boolean Implements ICarSystem.RangeXgridAuto
        Get
            If (Me._rangeXgridCount = 0 AndAlso Me._rangeXgridUserStep = 0) Then Return True
            Return Me._rangeXgridAuto
        End Get
        Set(ByVal value As Boolean)
            Me.SetRangeXgridAuto(value)
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when the stored flag changes. The flag has no effect while the raw X count
    ''' and step are both zero.
    ''' </summary>
    Public Overridable Function SetRangeXgridAuto(ByVal value As Boolean) As Boolean Implements ICarSystem.SetRangeXgridAuto
        Dim u As Boolean = (Me._rangeXgridAuto <> value)
        Me._rangeXgridAuto = value
        Return u
    End Function
    ''' <summary>
    ''' Exposes the X start date, which isDateAxis and the renderer's template and grid calls read.
    ''' </summary>
    Public Overridable ReadOnly Property RangeXstartDate() As DateTime Implements ICarSystem.RangeXstartDate
        Get
            Return Me._rangeXstartDate
        End Get
    End Property
    Public Overridable ReadOnly Property RangeXtext() As String Implements ICarSystem.RangeXtext
        Get
            Return Me._rangeXtext
        End Get
    End Property
    Public Overridable ReadOnly Property RangeXtextAlign() As System.Drawing.ContentAlignment Implements ICarSystem.RangeXtextAlign
        Get
            Return Me._rangeXtextAlign
        End Get
    End Property
    Public Overridable ReadOnly Property RangeXticksOption() As ScalingTickOption Implements ICarSystem.RangeXticksOption
        Get
            Return Me._rangeXticksOption
        End Get
    End Property
    Public Overridable ReadOnly Property RangeXunit() As String Implements ICarSystem.RangeXunit
        Get
            Return Me._rangeXunit
        End Get
    End Property

#End Region


End Class
