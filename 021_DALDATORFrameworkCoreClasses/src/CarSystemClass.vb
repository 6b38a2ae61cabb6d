' Models a two-dimensional value coordinate system drawn on a GDI+ Graphics. It stores each axis's
' range, texts, unit, grid settings, colors, font and pixel rectangles, then passes them with
' every call to a CarSystemRenderer, which draws and maps values to pixels and back. Drawing needs
' a Graphics from SetGraphics first, because every Draw method forwards the stored g. The pixel
' area comes from CarSysBounds: ClipRectangle or the explicit bounds, chosen by AutoSize, less the
' padding. Ranges are read through RangeX and RangeY, which apply the reversed flags and, for X, a
' spread, so grids, labels, ticks, drawing and mouse mapping all see the same derived values.
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Enums
Imports System.Drawing
Imports System.Windows.Forms

Namespace DALDATOR.Framework.Core.Classes

  ''' <summary>
  ''' DebuggerDisplay makes the debugger show the ToString text, and ExpandableObjectConverter lets
  ''' a property grid expand an instance into its public properties. Almost every member either
  ''' stores a setting in a private field or forwards the current settings to the renderer, so
  ''' behaviour depends on which setters ran before a draw call.
  ''' </summary>
  <System.Diagnostics.DebuggerDisplay("{ToString}"), System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> Public Class CarSystemClass
    Inherits DALDATORBaseClassEx
    Implements DALDATOR.Framework.Core.INTERFACEs.ICarSystem

    ''' <summary>
    ''' The reversed flags change only what the RangeX and RangeY getters return. The stored ranges
    ''' keep the order they were given in, so switching a flag back and forth never loses the
    ''' original range.
    ''' </summary>
    Private _RangeXreversed As Boolean
    Private _RangeYreversed As Boolean

    ''' <summary>
    ''' The stored auto flags matter only once an axis has a nonzero grid count or user step. While
    ''' both are zero, the RangeXgridAuto and RangeYgridAuto getters report True whatever is stored
    ''' here.
    ''' </summary>
    Private _rangeXgridAuto As Boolean
    Private _rangeYgridAuto As Boolean
    ''' <summary>
    ''' The X spread is added to the stored X range on every read of RangeX and subtracted in
    ''' SetRangeX. Until SetRangeXspread is called, it holds the structure's default value.
    ''' </summary>
    Private _rangeXspread As DALDATOR.Framework.Core.Structures.RangeF
    Private _rangeXdisplayFormat As String
    Private _rangeYdisplayFormat As String

    ''' <summary>
    ''' The Graphics comes from the caller through SetGraphics and is handed to the renderer by
    ''' every draw method. Dispose does not touch it, so its lifetime stays with the caller.
    ''' </summary>
    Private _g As Graphics
    Private _carSysBackColor As Color
    Private _Font As System.Drawing.Font
    Private _carSysForeColor As Color
    ''' <summary>
    ''' The explicit bounds feed CarSysBounds only while AutoSize is False. Otherwise ClipRectangle
    ''' is used as the base rectangle.
    ''' </summary>
    Private _carSysBounds As Rectangle
    Private _carSysPadding As Padding
    Private _ClipBackColor As Color
    ''' <summary>
    ''' The constructor sets this to True, so a new instance takes its drawing area from
    ''' ClipRectangle until SetAutoSize(False) is called.
    ''' </summary>
    Private _autoSize As Boolean

    Public Sub SetDrawArea(value As INTERFACEs.IDrawAreaBase)
      ' Do nothing (compatibility interface)
    End Sub

    ''' <summary>
    ''' Callers cannot obtain a draw area through this class: the getter returns Nothing regardless
    ''' of any SetDrawArea call.
    ''' </summary>
    Public ReadOnly Property DrawArea As INTERFACEs.IDrawAreaBase
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' The renderer performs all drawing and coordinate conversion for this class. CreateInstance
    ''' creates it, SetRenderer can replace it, and Dispose releases it. Almost every member
    ''' dereferences it without a null check.
    ''' </summary>
    Private _renderer As CarSystemRenderer

#Region "Constructors"

    ''' <summary>
    ''' The base constructor receives True. Then CreateInstance creates the renderer and the range,
    ''' text, color and bounds defaults, and CreateInstanceScaling sets the tick and alignment
    ''' defaults. The renderer must exist before any member reads CarSysBounds, which calls it.
    ''' </summary>
    Public Sub New()
      MyBase.New(True)

      Call CreateInstance()
      CreateInstanceScaling()

    End Sub

    ''' <summary>
    ''' The renderer is created first, then both axes get the same defaults: range -10 to +10, a
    ''' generic axis title, an empty unit, a transparent scaling background and no start date.
    ''' </summary>
    Private Sub CreateInstance()

      _renderer = New CarSystemRenderer

      ' SetRangeX takes the current spread off before storing. A later RangeX read adds it back,
      ' so the caller sees this range under the default spread.
      Call Me.SetRangeX(New Structures.RangeF(-10, +10)) ' set the default range
      Call Me.SetRangeXtext("x axis")
      Call Me.SetRangeXunit("")
      Call Me.SetRangeXbackColor(Color.Transparent)
      ' Passing Nothing for a Date gives the default DateTime, whose Ticks is 0. isDateAxis
      ' therefore reports the X axis as a non-date axis until a real start date is set.
      Call Me.SetRangeXstartDate(Nothing)

      Call Me.SetRangeY(New Structures.RangeF(-10, +10)) ' set the default range
      Call Me.SetRangeYtext("y axis")
      Call Me.SetRangeYunit("")
      Call Me.SetRangeYbackColor(Color.Transparent)
      Call Me.SetRangeYstartDate(Nothing)

      ' The class never replaces this default font by itself. SetFont swaps the reference, and
      ' text measuring for titles, grids and labels uses whichever font is current.
      Call Me.SetFont(New System.Drawing.Font("Arial", 9))

      Call Me.SetClipBackColor(Color.Transparent)
      ' With AutoSize set True below, this 200 by 200 clip rectangle, not the 100 by 100 bounds,
      ' is the initial base of CarSysBounds.
      Call SetClipRectangle(New Rectangle(0, 0, 200, 200))

      Call Me.SetCarSysBackColor(Color.Transparent)
      Call Me.SetCarSysForeColor(Color.Black)
      Call Me.SetCarSysBounds(New Rectangle(0, 0, 100, 100))
      ' Nothing for the Padding structure gives its default, with all four edges zero, so the
      ' padding initially removes nothing from the base rectangle.
      Call Me.SetCarSysPadding(Nothing)
      Call Me.SetAutoSize(True)

    End Sub

#End Region

    ''' <summary>
    ''' Disposal runs once, guarded by IsDisposed. The renderer is disposed and cleared only if it
    ''' implements IDisposable. Draw, grid and position calls must not follow disposal, because they
    ''' all go through the renderer.
    ''' </summary>
    Public Overrides Sub Dispose()
      If IsDisposed = False Then
        If TypeOf Renderer Is IDisposable Then
          DirectCast(Renderer, IDisposable).Dispose()
          _renderer = Nothing
        End If
        MyBase.Dispose()
      End If
    End Sub

#Region "Debuggger helper"

    ''' <summary>
    ''' Prints out a short description of the CARsystem when the CARsystem object is shown in the debugger.
    ''' </summary>
    Public Overrides Function ToString() As String
      ' The Y axis title comes first, followed by the derived X and Y range ends. With the
      ' constructor defaults and no spread effect, this reads as "y axis x=-10..10, y=-10..10".
      ' Because RangeX and RangeY are read, reversal and spread show up in the text.
      Return String.Format("{4} x={0}..{1}, y={2}..{3}", RangeX.Min, RangeX.Max, RangeY.Min, RangeY.Max, RangeYtext)
    End Function

#End Region

#Region "CarSys properties"

    ''' <summary>
    ''' Returns Nothing until SetGraphics has been called. Every drawing method forwards this value
    ''' to the renderer unchanged.
    ''' </summary>
    Public Overridable ReadOnly Property g() As Graphics Implements Interfaces.ICarSystem.g
      Get
        Return _g
      End Get
    End Property

    Public Overridable ReadOnly Property ClipBackColor() As Color Implements Interfaces.ICarSystem.ClipBackColor
      Get
        Return _ClipBackColor
      End Get
    End Property

    Public Overridable ReadOnly Property CarSysBounds() As Rectangle Implements Interfaces.ICarSystem.CarSysBounds
      Get
        ' Recomputed on every read: IIf chooses ClipRectangle when AutoSize is True and the
        ' explicit bounds otherwise, then the renderer applies CarSysPadding to that rectangle.
        ' Both IIf arguments are evaluated, but both are plain field reads.
        Dim bounds As Rectangle = _renderer.GetRectangleFromPadding(CType(IIf(AutoSize, ClipRectangle, _carSysBounds), Rectangle), CarSysPadding)
        ' A negative width or height from the renderer is raised to zero, leaving the location
        ' alone. A padding that over-consumes the base rectangle therefore yields an empty area
        ' rather than a negative size.
        If bounds.Width < 0 Then bounds.Width = 0
        If bounds.Height < 0 Then bounds.Height = 0
        Return bounds
      End Get
    End Property

    Public Overridable ReadOnly Property CarSysPadding() As Padding Implements Interfaces.ICarSystem.CarSysPadding
      Get
        Return _carSysPadding
      End Get
    End Property

    Public Overridable ReadOnly Property CarSysBackColor() As Color Implements Interfaces.ICarSystem.CarSysBackColor
      Get
        Return _carSysBackColor
      End Get
    End Property

    Public Overridable ReadOnly Property CarSysForeColor() As Color Implements Interfaces.ICarSystem.CarSysForeColor
      Get
        Return _carSysForeColor
      End Get
    End Property

    Public Overridable ReadOnly Property Font() As System.Drawing.Font Implements Interfaces.ICarSystem.Font
      Get
        Return _Font
      End Get
    End Property

    Public Overridable ReadOnly Property AutoSize() As Boolean Implements Interfaces.ICarSystem.AutoSize
      Get
        Return _autoSize
      End Get
    End Property

    ''' <summary>
    ''' Typed Object to satisfy the interface. The instance behind it is the CarSystemRenderer that
    ''' all drawing uses.
    ''' </summary>
    Public Overridable ReadOnly Property Renderer() As Object Implements Interfaces.ICarSystem.Renderer
      Get
        Return _renderer
      End Get
    End Property

    Public Overridable Sub SetRenderer(ByVal value As Object) Implements Interfaces.ICarSystem.SetRenderer
      ' Values that are not a CarSystemRenderer, Nothing included, are ignored without error, and
      ' the current renderer stays in place.
      If TypeOf value Is CarSystemRenderer Then
        _renderer = DirectCast(value, CarSystemRenderer)
      End If
    End Sub

    ''' <summary>
    ''' Must run before any Draw, title or scaling call, and again whenever the caller's Graphics
    ''' changes, since only this reference is ever drawn on.
    ''' </summary>
    Public Overridable Sub SetGraphics(ByVal g As Graphics) Implements Interfaces.ICarSystem.SetGraphics
      _g = g
    End Sub

    Public Overridable Sub SetClipBackColor(ByVal value As Color) Implements Interfaces.ICarSystem.SetClipBackColor
      _ClipBackColor = value
    End Sub

    Public Overridable Sub SetCarSysBounds(ByVal value As Rectangle) Implements Interfaces.ICarSystem.SetCarSysBounds
      _carSysBounds = value
    End Sub

    Public Overridable Sub SetCarSysPadding(ByVal value As Padding) Implements Interfaces.ICarSystem.SetCarSysPadding
      _carSysPadding = value
    End Sub

    Public Overridable Sub SetCarSysBackColor(ByVal value As Color) Implements Interfaces.ICarSystem.SetCarSysBackColor
      _carSysBackColor = value
    End Sub

    Public Overridable Sub SetCarSysForeColor(ByVal value As Color) Implements Interfaces.ICarSystem.SetCarSysForeColor
      _carSysForeColor = value
    End Sub

    Public Overridable Sub SetFont(ByVal value As System.Drawing.Font) Implements Interfaces.ICarSystem.SetFont
      _Font = value
    End Sub

    Public Overridable Sub SetAutoSize(ByVal value As Boolean) Implements Interfaces.ICarSystem.SetAutoSize
      ' The comparison only avoids a redundant assignment. There is no notification or
      ' recalculation, because CarSysBounds reads the flag fresh each time.
      If _autoSize <> value Then
        _autoSize = value
      End If
    End Sub

#End Region

#Region "Draw Methods"

    ''' <summary>
    ''' Draws an empty car system with no axis.
    ''' </summary>
    Public Overridable Sub DrawEmpty() Implements Interfaces.ICarSystem.DrawEmpty
      ' Fills the current CarSysBounds with the stored background color and draws no axes.
      _renderer.DrawEmpty(g, CarSysBackColor, CarSysBounds)
    End Sub

    Public Overridable Sub DrawEmpty(ByVal carSysBackColor As Color) Implements Interfaces.ICarSystem.DrawEmpty
      ' The color is stored first, so later parameterless DrawEmpty calls and the CarSysBackColor
      ' property use the same color.
      Call Me.SetCarSysBackColor(carSysBackColor)
      _renderer.DrawEmpty(g, Me.CarSysBackColor, CarSysBounds)
    End Sub

    ''' <summary>
    ''' Draws an empty car system with a set of axis.
    ''' </summary>
    Public Overridable Sub DrawAxis() Implements Interfaces.ICarSystem.DrawAxis
      ' The parameterless axis overloads default to a black pen and delegate to the pen overloads
      ' below.
      DrawAxis(Pens.Black)
    End Sub

    Public Overridable Sub DrawAxisX() Implements Interfaces.ICarSystem.DrawAxisX
      DrawAxisX(System.Drawing.Pens.Black)
    End Sub

    Public Overridable Sub DrawAxisY() Implements Interfaces.ICarSystem.DrawAxisY
      DrawAxisY(System.Drawing.Pens.Black)
    End Sub

    Public Overridable Sub DrawAxis(ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawAxis
      ' Receives the derived ranges, so reversal and the X spread decide where the axes fall
      ' inside CarSysBounds.
      _renderer.DrawAxis(g, drawPen, CarSysBounds, RangeX, RangeY)
    End Sub

    Public Overridable Sub DrawAxisX(ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawAxisX
      _renderer.DrawAxisX(g, drawPen, CarSysBounds, RangeX, RangeY)
    End Sub

    Public Overridable Sub DrawAxisY(ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawAxisY
      _renderer.DrawAxisY(g, drawPen, CarSysBounds, RangeX, RangeY)
    End Sub

    Public Overridable Function DrawPoints(ByVal pointArray As Point()) As Point() Implements Interfaces.ICarSystem.DrawPoints
      ' All DrawPoints overloads end in the renderer with the current bounds and derived ranges.
      ' Unless given, the pen defaults to black, stepped and marked default to False, there are no
      ' flags or flag font, and flags stay hidden. The renderer's pixel points are returned.
      Return _renderer.DrawPoints(g, CarSysBounds, Pens.Black, RangeX, RangeY, pointArray, False, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, False, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, pointStepped, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, pointStepped, pointMarked, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Point(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    ''' <summary>
    ''' Same default chain as the Point overloads, but for OsiPointF arrays. The renderer overload
    ''' is selected by the array type.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArrayF As Structures.OsiPointF()) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, Pens.Black, RangeX, RangeY, pointArrayF, False, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Structures.OsiPointF(), ByVal pen As Pen) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArrayF, False, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Structures.OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArrayF, pointStepped, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Structures.OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, pointStepped, pointMarked, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArrayF As Structures.OsiPointF(), ByVal pen As Pen, ByVal pointStepped As Boolean, ByVal pointMarked As Boolean, ByVal flags As OsiFlagCollection, ByVal flagFont As System.Drawing.Font, ByVal flagVisible As Boolean) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArrayF, pointStepped, pointMarked, flags, flagFont, flagVisible)
    End Function

    ''' <summary>
    ''' The renderer's STpoint overload takes one Boolean fewer, so a single False comes before the
    ''' flag arguments, which again default to none and hidden.
    ''' </summary>
    Public Overridable Function DrawPoints(ByVal pointArray As Structures.STpoint()) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, Pens.Black, RangeX, RangeY, pointArray, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoints(ByVal pointArray As Structures.STpoint(), ByVal pen As Pen) As Point() Implements Interfaces.ICarSystem.DrawPoints
      Return _renderer.DrawPoints(g, CarSysBounds, pen, RangeX, RangeY, pointArray, False, Nothing, Nothing, False)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double) As System.Drawing.Point Implements Interfaces.ICarSystem.DrawPoint
      ' The short DrawPoint overloads pass no text and a black pen to the four-argument overload,
      ' so there is one place to change the drawing call.
      Return DrawPoint(x, y, Nothing, Pens.Black)
    End Function
    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String) As System.Drawing.Point Implements Interfaces.ICarSystem.DrawPoint
      Return Me.DrawPoint(x, y, text, Pens.Black)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal pen As Pen) As System.Drawing.Point Implements Interfaces.ICarSystem.DrawPoint
      Return Me.DrawPoint(x, y, Nothing, pen)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen) As System.Drawing.Point Implements Interfaces.ICarSystem.DrawPoint
      ' x and y are values on the axes, not pixels. The renderer maps them with the current bounds
      ' and ranges and draws any text with the class Font.
      Return _renderer.DrawPoint(g, pen, CarSysBounds, RangeX, RangeY, x, y, text, Font)
    End Function

    Public Overridable Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String, ByVal pen As Pen, ByVal backGroundColor As Color) As System.Drawing.Point Implements Interfaces.ICarSystem.DrawPoint
      ' The same as the previous overload, with a background color also passed to the renderer for
      ' the point's text.
      Return _renderer.DrawPoint(g, pen, CarSysBounds, RangeX, RangeY, x, y, text, Font, backGroundColor)
    End Function

    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As System.Drawing.Point() Implements Interfaces.ICarSystem.DrawLine
      Return Me.DrawLine(x1, y1, x2, y2, Pens.Black)
    End Function

    Public Overridable Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal drawPen As Pen) As System.Drawing.Point() Implements Interfaces.ICarSystem.DrawLine
      ' Both endpoints are given as axis values and mapped through the current bounds and derived
      ' ranges. The mouse overlay methods reuse this overload for their lines.
      Return _renderer.DrawLine(g, drawPen, CarSysBounds, RangeX, RangeY, x1, y1, x2, y2)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF, ByVal startColor As Color, ByVal endColor As Color, _
                          ByVal linearGradientMode As System.Drawing.Drawing2D.LinearGradientMode) As Rectangle Implements Interfaces.ICarSystem.DrawZone
      ' xRange and yRange mark the zone in axis values. The renderer fills it with a gradient from
      ' startColor to endColor in the given direction and returns the resulting rectangle.
      Return _renderer.DrawZone(g, startColor, endColor, linearGradientMode, CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF, ByVal brush As Brush) As Rectangle Implements Interfaces.ICarSystem.DrawZone
      Return _renderer.DrawZone(g, brush, CarSysBounds, Me.RangeX, Me.RangeY, xRange, yRange)
    End Function

    Public Overridable Function DrawZone(ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF) As Rectangle Implements Interfaces.ICarSystem.DrawZone
      ' Without a brush, the zone is filled with solid black through the brush overload.
      Return Me.DrawZone(xRange, yRange, Brushes.Black)
    End Function

    ''' <summary>
    ''' Unlike most drawing members here, the rectangle and fill helpers are not Overridable and do
    ''' not implement the interface.
    ''' </summary>
    Public Function DrawRectangle(ByVal xRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal yRange As DALDATOR.Framework.Core.Structures.RangeF) As System.Drawing.Rectangle
      Return Me.DrawRectangle(xRange, yRange, Pens.Black)
    End Function

    Public Function DrawRectangle(ByVal xRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal yRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal drawPen As Pen) As System.Drawing.Rectangle
      Return _renderer.DrawRectangle(g, drawPen, CarSysBounds, RangeX, RangeY, xRange, yRange)
    End Function

    Public Function FillRectangle(ByVal rect As System.Drawing.Rectangle) As System.Drawing.Rectangle
      Return Me.FillRectangle(rect, Brushes.Black)
    End Function

    Public Function FillRectangle(ByVal xRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal yRange As DALDATOR.Framework.Core.Structures.RangeF) As System.Drawing.Rectangle
      Return Me.FillRectangle(xRange, yRange, Brushes.Black)
    End Function

    Public Function FillRectangle(ByVal rect As System.Drawing.Rectangle, ByVal brush As Brush) As System.Drawing.Rectangle
      ' The Rectangle overload passes rect to the renderer together with the current bounds and
      ' ranges, and the renderer's result is returned.
      Return _renderer.FillRectangle(g, brush, CarSysBounds, RangeX, RangeY, rect)
    End Function

    Public Function FillRectangle(ByVal xRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal yRange As DALDATOR.Framework.Core.Structures.RangeF, ByVal brush As Brush) As System.Drawing.Rectangle
      Return _renderer.FillRectangle(g, brush, CarSysBounds, RangeX, RangeY, xRange, yRange)
    End Function

    Public Overridable Function DrawImage(ByVal image As Bitmap, ByVal xRange As Structures.RangeF, ByVal yRange As Structures.RangeF) As Rectangle Implements Interfaces.ICarSystem.DrawImage
      ' The image is placed over the area given in axis values by xRange and yRange, within the
      ' current bounds.
      Return _renderer.DrawImage(g, CarSysBounds, RangeX, RangeY, xRange, yRange, image)
    End Function

    Public Function DrawLogo(ByVal logo As Bitmap, ByVal textAlign As ContentAlignment) As Rectangle
      ' The logo is positioned only by CarSysBounds and the alignment. No axis range is passed.
      Return _renderer.DrawLogo(g, CarSysBounds, logo, textAlign)
    End Function

    Public Overridable Sub DrawGridsX() Implements Interfaces.ICarSystem.DrawGridsX
      ' Parameterless grid drawing uses a light gray pen and the grid positions computed by
      ' GetGridsX or GetGridsY.
      DrawGridsX(Pens.LightGray)
    End Sub

    Public Overridable Sub DrawGridsY() Implements Interfaces.ICarSystem.DrawGridsY
      DrawGridsY(Pens.LightGray)
    End Sub

    Public Overridable Sub DrawGridsX(ByVal grids() As Double, ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawGridsX
      ' Draws the caller's grid values as given. The values are not checked against RangeX.
      _renderer.DrawGridsX(g, drawPen, CarSysBounds, RangeX, RangeY, grids)
    End Sub

    Public Overridable Sub DrawGridsY(ByVal grids() As Double, ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawGridsY
      _renderer.DrawGridsY(g, drawPen, CarSysBounds, RangeX, RangeY, grids)
    End Sub

    Public Overridable Sub DrawGridsX(ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawGridsX
      ' Grid positions come from GetGridsX, so automatic mode, grid count, user step and label
      ' width all affect where the lines fall.
      _renderer.DrawGridsX(g, drawPen, CarSysBounds, RangeX, RangeY, GetGridsX())
    End Sub

    Public Overridable Sub DrawGridsY(ByVal drawPen As Pen) Implements Interfaces.ICarSystem.DrawGridsY
      _renderer.DrawGridsY(g, drawPen, CarSysBounds, RangeX, RangeY, GetGridsY())
    End Sub

    Public Sub DrawGrids()
      ' X grids are drawn before Y grids, each with the default light gray pen.
      Me.DrawGridsX()
      Me.DrawGridsY()
    End Sub

    Public Sub DrawGrids(ByVal grids() As Double, ByVal drawPen As System.Drawing.Pen)
      ' The same array supplies positions for both axes, so its values must make sense within both
      ' RangeX and RangeY.
      Me.DrawGridsX(grids, drawPen)
      Me.DrawGridsY(grids, drawPen)
    End Sub

    Public Sub DrawGrids(ByVal drawPen As System.Drawing.Pen)
      Me.DrawGridsX(drawPen)
      Me.DrawGridsY(drawPen)
    End Sub

#End Region

#Region "Mouse and zoom"

    Public Overridable Function DrawMousePoint(ByVal control As Control, ByVal drawPen As Pen, Optional ByVal round As Boolean = False) As Point Implements Interfaces.ICarSystem.DrawMousePoint
      ' Converts the mouse position over the control into axis values without clamping to the
      ' range, optionally rounded. The point is drawn there, and the renderer's pixel mouse
      ' position is returned instead of the value point.
      Dim mousePoint As Structures.OsiPointF = GetMousePoint(control, False, round)
      DrawPoint(mousePoint.X, mousePoint.Y, drawPen)
      Return _renderer.GetMousePoint(control)
    End Function

    Public Overridable Function DrawMouseCross(ByVal control As Control, ByVal drawPen As Pen, Optional ByVal round As Boolean = False) As Point Implements Interfaces.ICarSystem.DrawMouseCross
      Dim mousePoint As Structures.OsiPointF = GetMousePoint(control, False, round)
      ' The vertical line runs from RangeY.Max to RangeY.Min at the mouse X value. The horizontal
      ' line then spans RangeX.Min to RangeX.Max at the mouse Y value. Because derived ranges are
      ' used, the lines cover the full area even on reversed axes.
      DrawLine(mousePoint.X, RangeY.Max, mousePoint.X, RangeY.Min, drawPen)
      DrawLine(RangeX.Min, mousePoint.Y, RangeX.Max, mousePoint.Y, drawPen)
      Return _renderer.GetMousePoint(control)
    End Function

    Public Overridable Function DrawMouseXaxis(ByVal control As Control, ByVal drawPen As Pen, Optional ByVal round As Boolean = False) As Point Implements Interfaces.ICarSystem.DrawMouseXaxis
      Dim mousePoint As Structures.OsiPointF = GetMousePoint(control, False, round)
      ' Draws only the horizontal line through the mouse Y value across the whole X range, then
      ' returns the pixel mouse position.
      DrawLine(RangeX.Min, mousePoint.Y, RangeX.Max, mousePoint.Y, drawPen)
      Return _renderer.GetMousePoint(control)
    End Function

    Public Overridable Function DrawMouseYaxis(ByVal control As Control, ByVal drawPen As Pen, Optional ByVal round As Boolean = False) As Point Implements Interfaces.ICarSystem.DrawMouseYaxis
      Dim mousePoint As Structures.OsiPointF = GetMousePoint(control, False, round)
      ' Draws only the vertical line through the mouse X value across the whole Y range, then
      ' returns the pixel mouse position.
      DrawLine(mousePoint.X, RangeY.Max, mousePoint.X, RangeY.Min, drawPen)
      Return _renderer.GetMousePoint(control)
    End Function

    Public Overridable Function DrawZoomNet(ByVal p1 As Structures.OsiPointF, ByVal p2 As Structures.OsiPointF) As Rectangle Implements Interfaces.ICarSystem.DrawZoomNet
      ' The two-point zoom overloads default to black text on a transparent background.
      Return DrawZoomNet(p1, p2, Color.Black, Color.Transparent)
    End Function

    Public Overridable Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point) As Rectangle Implements Interfaces.ICarSystem.DrawZoomPxl
      ' The pixel variant passes no bounds or ranges, because p1 and p2 are already control
      ' pixels.
      Return DrawZoomPxl(p1, p2, Color.Black, Color.Transparent)
    End Function

    Public Overridable Function DrawZoomNet(ByVal p1 As Structures.OsiPointF, ByVal p2 As Structures.OsiPointF, ByVal textForeColor As Color, ByVal backColor As Color) As Rectangle Implements Interfaces.ICarSystem.DrawZoomNet
      ' p1 and p2 are axis values. The renderer receives the bounds and derived ranges to place
      ' the zoom rectangle it returns.
      Return _renderer.DrawZoomNet(g, CarSysBounds, RangeX, RangeY, p1, p2, textForeColor, backColor)
    End Function

    Public Overridable Function DrawZoomPxl(ByVal p1 As Point, ByVal p2 As Point, ByVal textForeColor As Color, ByVal backColor As Color) As Rectangle Implements Interfaces.ICarSystem.DrawZoomPxl
      Return _renderer.DrawZoomPxl(g, p1, p2, textForeColor, backColor)
    End Function

    Public Function GetMousePoint(ByVal control As Control, Optional ByVal limitIfOutOfRange As Boolean = False, Optional ByVal round As Boolean = False) As Structures.OsiPointF
      ' This is the single conversion from the control's mouse position to axis values. The mouse
      ' drawing methods call it with limitIfOutOfRange False, so a cursor outside the bounds
      ' yields values outside the range.
      Return _renderer.GetMousePoint(control, CarSysBounds, RangeX, RangeY, limitIfOutOfRange, round)
    End Function

#End Region

#Region "Titles"

    ''' <summary>
    ''' The X title is measured with TextRenderer, centered horizontally on CarSysBounds and placed
    ''' flush with its bottom edge, then drawn with GDI+ in CarSysForeColor. The Using block
    ''' disposes the brush, and the rectangle is returned so callers can reserve that space.
    ''' </summary>
    Public Overridable Function DrawTitleX() As Rectangle Implements Interfaces.ICarSystem.DrawTitleX
      Dim textSize As Size
      Dim titleRect As Rectangle
      Using textBrush As New SolidBrush(CarSysForeColor)
        textSize = TextRenderer.MeasureText(RangeXtext, Font)
        Dim bounds As Rectangle = CarSysBounds
        titleRect.Size = textSize
        ' For bounds at left 10, top 20, size 200 by 100 and text 40 by 15, x = CInt(10 + 160 / 2)
        ' = 90 and y = 120 - 15 = 105. "/" yields a Double and CInt rounds halves to even, so a
        ' gap of 161 gives CInt(90.5) = 90.
        titleRect.Location = New Point(CInt(bounds.Left + (bounds.Width - textSize.Width) / 2), bounds.Bottom - textSize.Height)
        g.DrawString(RangeXtext, Font, textBrush, titleRect)
        textSize = Nothing
        bounds = Nothing
        Return titleRect
      End Using
    End Function

    Public Overridable Function DrawTitleY() As Rectangle Implements Interfaces.ICarSystem.DrawTitleY
      Dim textSize As Size
      Dim titleRect As Rectangle
      Using textBrush As New SolidBrush(CarSysForeColor)
        textSize = TextRenderer.MeasureText(RangeYtext, Font)
        Dim bounds As Rectangle = CarSysBounds
        ' The text is drawn rotated by 270 degrees, so the returned rectangle swaps the measured
        ' width and height to describe the upright footprint at the left edge.
        titleRect.Size = New Size(textSize.Height, textSize.Width)
        ' Vertical centring uses the text width, because that becomes the height after rotation.
        ' For bounds top 20, height 100 and text width 40: y = CInt(20 + 60 / 2) = 50.
        titleRect.Location = New Point(bounds.Left, CInt(bounds.Top + (bounds.Height - textSize.Width) / 2))
        DrawingEx.DrawRotatedString(g, RangeYtext, Font, titleRect.Location, textBrush, 270)
        textSize = Nothing
        bounds = Nothing
        Return titleRect
      End Using
    End Function

#End Region

#Region "Positions"

    Public Overridable Function Contains(ByVal x As Double, ByVal y As Double) As Boolean Implements Interfaces.ICarSystem.Contains
      ' Works purely in axis values against the derived ranges, with no pixel bounds. The renderer
      ' member is named Containts.
      Return _renderer.Containts(RangeX, RangeY, x, y)
    End Function

    Public Overridable Function Contains(ByVal p As Structures.OsiPointF) As Boolean Implements Interfaces.ICarSystem.Contains
      Return _renderer.Containts(RangeX, RangeY, p)
    End Function

    Public Overridable Function GetPositionX(ByVal value As Double) As Double Implements Interfaces.ICarSystem.GetPositionX
      ' Value to pixel: the renderer maps value onto CarSysBounds using the derived X range.
      ' GetPositionY does the same vertically with RangeY.
      Return _renderer.GetPositionX(CarSysBounds, RangeX, value)
    End Function

    Public Overridable Function GetPositionY(ByVal value As Double) As Double Implements Interfaces.ICarSystem.GetPositionY
      Return _renderer.GetPositionY(CarSysBounds, RangeY, value)
    End Function

    Public Overridable Function GetCarSysX(ByVal xPosition As Double) As Double Implements Interfaces.ICarSystem.GetCarSysX
      ' Pixel to value. The position is converted with CInt before it reaches the renderer, so
      ' fractions round half to even: 12.5 becomes 12 and 13.5 becomes 14.
      Return _renderer.GetCarSysX(CarSysBounds, RangeX, CInt(xPosition), False)
    End Function

    Public Overridable Function GetCarSysY(ByVal yPosition As Double) As Double Implements Interfaces.ICarSystem.GetCarSysY
      Return _renderer.GetCarSysY(CarSysBounds, RangeY, CInt(yPosition), False)
    End Function

#End Region

#Region "Grids"

    Public Function GetGridsX() As Double()
      ' While the X axis is automatic, RangeXgridUserStep reads 0, so a configured step is passed
      ' only in manual mode.
      Return GetGridsX(RangeXgridUserStep)
    End Function

    Public Function GetGridsX(ByVal griduserStep As Double) As Double()
      ' The renderer builds a sample label from the range, unit, start date and format. Its
      ' measured width lets the grid spacing account for label size, while the Y versions measure
      ' height because Y labels stack vertically.
      Dim textTemplate As String = _renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto)
      ' The grid count arrives through RangeXgridCount, which reads 0 in automatic mode. The start
      ' date and the isDateAxis result tell the renderer whether X values are treated as dates.
      Return _renderer.GetGrids(Axis.X, RangeX, CarSysBounds.Width, TextRenderer.MeasureText(textTemplate, Font).Width, RangeXgridAuto, RangeXgridCount, griduserStep, isDateAxis(Axis.X), RangeXstartDate, 0)
    End Function

    Public Function GetGridX() As Double
      Dim textTemplate As String = _renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto)
      ' Uses the same inputs as GetGridsX, except no user step, and returns the single Double the
      ' renderer computes.
      Return _renderer.GetGrid(Axis.X, RangeX, CarSysBounds.Width, TextRenderer.MeasureText(textTemplate, Font).Width, RangeXgridAuto, RangeXgridCount, isDateAxis(Axis.X))
    End Function

    Private ReadOnly Property isDateAxis(ByVal axis As Axis) As Boolean
      Get
        ' X counts as a date axis whenever its start date has positive ticks, meaning any date
        ' after the default set by the constructor. Y is reported as a non-date axis regardless of
        ' RangeYstartDate.
        If axis = Axis.X Then Return RangeXstartDate.Ticks > 0
        Return False
      End Get
    End Property

    Public Function GetGridsY() As Double()
      Return GetGridsY(RangeYgridUserStep)
    End Function

    Public Function GetGridsY(ByVal griduserStep As Double) As Double()
      Dim textTemplate As String = _renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto)
      Return _renderer.GetGrids(Axis.Y, RangeY, CarSysBounds.Height, TextRenderer.MeasureText(textTemplate, Font).Height, RangeYgridAuto, RangeYgridCount, griduserStep, isDateAxis(Axis.Y), RangeYstartDate, 0)
    End Function

    Public Function GetGridY() As Double
      Dim textTemplate As String = _renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto)
      Return _renderer.GetGrid(Axis.Y, RangeY, CarSysBounds.Height, TextRenderer.MeasureText(textTemplate, Font).Height, RangeYgridAuto, RangeYgridCount, isDateAxis(Axis.Y))
    End Function

#End Region

#Region "Range properties"


    ''' <summary>
    ''' Gets/Sets a value that indicates if the RangeX Max in at the left side or right side.
    ''' If true, the Range.Max is shown at the left side of the Carsystem
    ''' </summary><remarks></remarks>

    Public Overridable Sub SetRangeXreversed(ByVal value As Boolean) Implements Interfaces.ICarSystem.SetRangeXreversed
      ' The setters only store the flag. The effect appears on the next read of RangeX or RangeY,
      ' and through them in every draw and grid call.
      _RangeXreversed = value
    End Sub

    Public Overridable Sub SetRangeYreversed(ByVal value As Boolean) Implements Interfaces.ICarSystem.SetRangeYreversed
      _RangeYreversed = value
    End Sub

    Public ReadOnly Property RangeXreversed() As Boolean Implements Interfaces.ICarSystem.RangeXreversed
      Get
        Return _RangeXreversed
      End Get
    End Property

    Public ReadOnly Property RangeYreversed() As Boolean Implements Interfaces.ICarSystem.RangeYreversed
      Get
        Return _RangeYreversed
      End Get
    End Property

    ''' <summary>
    ''' Gets the color of the vertical scaling markers (valuetitles).
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXforeColor() As System.Drawing.Color Implements Interfaces.ICarSystem.RangeXforeColor
      Get
        ' Both scaling fore colors return the shared CarSysForeColor, so a DrawRange*scaling call
        ' that sets a text color changes it for both axes and for the titles.
        Return _carSysForeColor
      End Get
    End Property

    ''' <summary>
    ''' Gets the color of the horizontal scaling markers (valuetitles).
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYforeColor() As System.Drawing.Color Implements Interfaces.ICarSystem.RangeYforeColor
      Get
        Return _carSysForeColor
      End Get
    End Property

    Private _rangeXbackColor As Color
    ''' <summary>
    ''' Gets the background color of the vertical scaling area.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXbackColor() As System.Drawing.Color Implements Interfaces.ICarSystem.RangeXbackColor
      Get
        Return _rangeXbackColor
      End Get
    End Property

    Public Overridable Sub SetRangeXbackColor(ByVal value As Color) Implements Interfaces.ICarSystem.SetRangeXbackColor
      _rangeXbackColor = value
    End Sub

    ''' <summary>
    ''' The stored count is kept even while the axis is automatic. The getter hides it by returning
    ''' 0, and it returns again once automatic mode is off.
    ''' </summary>
    Private _rangeXgridCount As Integer
    ''' <summary>
    ''' Gets the general number of grid points used for generating the vertical gridlines.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXgridCount() As Integer Implements Interfaces.ICarSystem.RangeXgridCount
      Get
        ' Example: SetRangeXgridCount(5) leaves the stored auto flag at its default False, so auto
        ' turns off and this returns 5. A later SetRangeXgridAuto(True) makes it return 0, with
        ' the 5 still stored.
        If Me.RangeXgridAuto Then
          Return 0
        Else
          Return _rangeXgridCount
        End If
      End Get
    End Property

    Public Overridable Sub SetRangeXgridCount(ByVal value As Integer) Implements Interfaces.ICarSystem.SetRangeXgridCount
      _rangeXgridCount = value
    End Sub

    Private _rangeXgridUserStep As Double

    ''' <summary>
    ''' Gets the user-defined increment between the grid lines.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXgridUserStep() As Double Implements Interfaces.ICarSystem.RangeXgridUserStep
      Get
        If Me.RangeXgridAuto Then
          Return 0
        Else
          Return _rangeXgridUserStep
        End If
      End Get
    End Property

    Public Overridable Sub SetRangeXgridUserStep(ByVal value As Double) Implements Interfaces.ICarSystem.SetRangeXgridUserStep
      ' The step is kept as given, fractions included. A zero step together with a zero count
      ' turns the X axis back to automatic grids.
      _rangeXgridUserStep = value
    End Sub

    ''' <summary>
    ''' Gets/Sets a value that indicates if the grid distance should be automatically calculated
    ''' and adapted to a reasonable position. Until .Net 2.0 the value was ignored and automatically
    ''' set to "True". 
    ''' </summary><remarks></remarks>
    Public Overridable Property RangeXgridAuto() As Boolean Implements Interfaces.ICarSystem.RangeXgridAuto
      Get
        ' if not set yet, then the automatic gridAuto always will be set to true
        If _rangeXgridCount = 0 AndAlso _rangeXgridUserStep = 0 Then Return True
        ' Once a count or user step is nonzero, the stored flag decides. It starts False, so
        ' setting only a count or a step switches the axis to manual grids.
        Return _rangeXgridAuto
      End Get
      Set(ByVal value As Boolean)
        Call Me.SetRangeXgridAuto(value)
      End Set
    End Property

    Public Overridable Function SetRangeXgridAuto(ByVal value As Boolean) As Boolean Implements Interfaces.ICarSystem.SetRangeXgridAuto
      ' Reports whether the stored flag changed, not whether the effective RangeXgridAuto changed.
      ' With count and step both zero it can return True while the getter still reads True.
      SetRangeXgridAuto = (_rangeXgridAuto <> value)
      _rangeXgridAuto = value
    End Function

    Private _rangeXstartDate As Date
    ''' <summary>
    ''' Gets the starting point of the vertical scaling area.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXstartDate() As System.DateTime Implements Interfaces.ICarSystem.RangeXstartDate
      Get
        Return _rangeXstartDate
      End Get
    End Property

    Public Overridable Sub SetRangeXstartDate(ByVal value As Date) Implements Interfaces.ICarSystem.SetRangeXstartDate
      ' A start date with positive ticks makes X a date axis for grid computation. The date is
      ' also passed into text templates and scaling labels.
      _rangeXstartDate = value
    End Sub

    Private _rangeXtext As String
    ''' <summary>
    ''' Gets the units of the vertical axis. Return "" if not wanted.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXtext() As String Implements Interfaces.ICarSystem.RangeXtext
      Get
        Return _rangeXtext
      End Get
    End Property

    Public Overridable Sub SetRangeXtext(ByVal value As String) Implements Interfaces.ICarSystem.SetRangeXtext
      _rangeXtext = value
    End Sub

    Private _rangeXtextAlign As ContentAlignment
    ''' <summary>
    ''' Gets the position of the vertical scaling. If ContentAlignment = MiddleLeft
    ''' the scaling is placed on the left side, MiddleRight means the right side of the
    ''' Car System.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXtextAlign() As System.Drawing.ContentAlignment Implements Interfaces.ICarSystem.RangeXtextAlign
      Get
        Return _rangeXtextAlign
      End Get
    End Property

    Private _rangeXticksOption As ScalingTickOption

    Public Overridable ReadOnly Property RangeXticksOption() As ScalingTickOption Implements Interfaces.ICarSystem.RangeXticksOption
      Get
        Return _rangeXticksOption
      End Get
    End Property

    Private _rangeXunit As String
    ''' <summary>
    ''' Gets the units of the vertical axis. Return "" if not wanted.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeXunit() As String Implements Interfaces.ICarSystem.RangeXunit
      Get
        Return _rangeXunit
      End Get
    End Property

    Public Overridable Function SetRangeXunit(ByVal value As String) As Boolean Implements Interfaces.ICarSystem.SetRangeXunit
      ' VB string comparison treats Nothing and "" as equal, so switching between them returns
      ' False. The value is stored in either case.
      SetRangeXunit = (_rangeXunit <> value)
      _rangeXunit = value
    End Function

    Private _rangeY As Structures.RangeF
    ''' <summary>
    ''' Gets the y range of the car system or clip rectangle.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeY() As Structures.RangeF Implements Interfaces.ICarSystem.RangeY
      Get
        Dim tmpRangeY As DALDATOR.Framework.Core.Structures.RangeF

        If Me.RangeYreversed Then
          ' The field is copied into a local before Reverse is called. Because RangeF is a
          ' structure, the stored range cannot change, whether Reverse alters its instance or
          ' returns a new one.
          tmpRangeY = _rangeY:          Return tmpRangeY.Reverse()
        Else
          Return _rangeY
        End If
      End Get
    End Property

    Public Overridable Function SetRangeY(ByVal value As Structures.RangeF) As Boolean Implements Interfaces.ICarSystem.SetRangeY

      ' Unlike X, the Y range is stored as given, with no spread applied. The RangeF equality
      ' operator decides whether anything changed, and the Boolean tells the caller.
      If _rangeY = value Then Return False

      _rangeY = value

      Return True

    End Function

    Private _rangeYbackColor As Color
    ''' <summary> 
    ''' Gets the background color of the horizontal scaling area.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYbackColor() As System.Drawing.Color Implements Interfaces.ICarSystem.RangeYbackColor
      Get
        Return _rangeYbackColor
      End Get
    End Property

    Public Overridable Sub SetRangeYbackColor(ByVal value As Color) Implements Interfaces.ICarSystem.SetRangeYbackColor
      _rangeYbackColor = value
    End Sub

    Private _rangeYgridCount As Integer
    ''' <summary>
    ''' Gets the general number of grid points used for generating the horizontal gridlines.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYgridCount() As Integer Implements Interfaces.ICarSystem.RangeYgridCount
      Get
        If Me.RangeYgridAuto Then
          Return 0
        Else
          Return _rangeYgridCount
        End If
      End Get
    End Property

    Public Overridable Sub SetRangeYgridCount(ByVal value As Integer) Implements Interfaces.ICarSystem.SetRangeYgridCount
      _rangeYgridCount = value
    End Sub

    Private _rangeYgridUserStep As Double
    ''' <summary>
    ''' Gets the user-defined increment between the grid lines.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYgridUserStep() As Double Implements Interfaces.ICarSystem.RangeYgridUserStep
      Get
        If Me.RangeYgridAuto Then
          Return 0
        Else
          Return _rangeYgridUserStep
        End If
      End Get
    End Property

    Public Overridable Sub SetRangeYgridUserStep(ByVal value As Double) Implements Interfaces.ICarSystem.SetRangeYgridUserStep
      ' Kept as given, as for X. A zero step with a zero count makes the Y axis automatic again.
      _rangeYgridUserStep = value
    End Sub

    ''' <summary>
    ''' Gets/Sets a value that indicates if the grid distance should be automatically calculated
    ''' and adapted to a reasonable position. Until .Net 2.0 the value was ignored and automatically
    ''' set to "True". 
    ''' </summary><remarks></remarks>
    Public Overridable Property RangeYgridAuto() As Boolean Implements Interfaces.ICarSystem.RangeYgridAuto
      Get
        ' if not set yet, then the automatic gridAuto always will be set to true
        If _rangeYgridCount = 0 AndAlso _rangeYgridUserStep = 0 Then Return True
        ' As for X, the stored Y flag decides once the count or user step is nonzero, and its
        ' default False makes that axis manual.
        Return _rangeYgridAuto
      End Get

      Set(ByVal value As Boolean)
        Call Me.SetRangeYgridAuto(value)
      End Set
    End Property

    Public Overridable Function SetRangeYgridAuto(ByVal value As Boolean) As Boolean Implements Interfaces.ICarSystem.SetRangeYgridAuto
      ' Reports a change of the stored flag only, which can differ from a change in the effective
      ' RangeYgridAuto value.
      SetRangeYgridAuto = (_rangeYgridAuto <> value)
      _rangeYgridAuto = value
    End Function

    Private _rangeYstartDate As Date
    ''' <summary>
    ''' Gets the starting point of the horizontal scaling area.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYstartDate() As System.DateTime Implements Interfaces.ICarSystem.RangeYstartDate
      Get
        Return _rangeYstartDate
      End Get
    End Property

    Public Overridable Sub SetRangeYstartDate(ByVal value As Date) Implements Interfaces.ICarSystem.SetRangeYstartDate
      _rangeYstartDate = value
    End Sub

    Private _rangeYtext As String
    ''' <summary>
    ''' Gets the units of the horizontal axis. Return "" if not wanted.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYtext() As String Implements Interfaces.ICarSystem.RangeYtext
      Get
        Return _rangeYtext
      End Get
    End Property

    Public Overridable Sub SetRangeYtext(ByVal value As String) Implements Interfaces.ICarSystem.SetRangeYtext
      _rangeYtext = value
    End Sub

    Private _rangeYtextAlign As ContentAlignment
    ''' <summary>
    ''' Gets the position of the horizontal scaling markers. If ContentAlignment = MiddleLeft
    ''' the scaling is placed on the left side, MiddleRight means the right side of the
    ''' Car System.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYtextAlign() As System.Drawing.ContentAlignment Implements Interfaces.ICarSystem.RangeYtextAlign
      Get
        Return _rangeYtextAlign
      End Get
    End Property

    Private _rangeYticksOption As ScalingTickOption
    Public Overridable ReadOnly Property RangeYticksOption() As ScalingTickOption Implements Interfaces.ICarSystem.RangeYticksOption
      Get
        Return _rangeYticksOption
      End Get
    End Property

    Private _rangeYunit As String
    ''' <summary>
    ''' Gets the units of the horizontal axis. Return "" if not wanted.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeYunit() As String Implements Interfaces.ICarSystem.RangeYunit
      Get
        Return _rangeYunit
      End Get
    End Property

    Public Overridable Function SetRangeYunit(ByVal value As String) As Boolean Implements Interfaces.ICarSystem.SetRangeYunit
      ' As with X, Nothing and "" compare equal, so the returned change flag is False between
      ' them.
      SetRangeYunit = (_rangeYunit <> value)
      _rangeYunit = value
    End Function

    Public Overridable ReadOnly Property RangeXdata() As Structures.ScalingData Implements Interfaces.ICarSystem.RangeXdata
      Get

        ' A snapshot built from the derived getters: both range arguments receive RangeX with
        ' reversal and spread applied. Grid count and user step come through the auto-aware
        ' getters, so an automatic axis reports 0 for both.
        Return New Structures.ScalingData( _
                0, Me.RangeX, Me.RangeX, Me.RangeXunit, Me.RangeXgridCount, _
                Me.RangeXgridUserStep, Me.RangeXforeColor, Me.RangeXbackColor, Me.RangeXstartDate, _
                Me.RangeXreversed, Me.RangeXtextAlign, Me.RangeXticksOption, Me.RangeXtext, _
                RangeXdisplayFormat, False)

      End Get
    End Property

    Public Sub SetRangeXdata(ByVal value As Structures.ScalingData) Implements Interfaces.ICarSystem.SetRangeXdata
    End Sub

    Public Sub SetRangeYdata(ByVal value As Structures.ScalingData) Implements Interfaces.ICarSystem.SetRangeYdata
    End Sub

    Public Sub CopyRangeDataFromCarSystemImpl(carSystemImpl As INTERFACEs.ICarSystem) Implements INTERFACEs.ICarSystem.CopyRangeDataFromCarSystemImpl
    End Sub

    Public Overridable ReadOnly Property RangeYdata() As Structures.ScalingData Implements Interfaces.ICarSystem.RangeYdata
      Get
        ' The Y snapshot follows the same pattern, with RangeY in both range slots and zero count
        ' and step while the Y axis is automatic.
        Return New Structures.ScalingData(0, Me.RangeY, Me.RangeY, Me.RangeYunit, Me.RangeYgridCount, Me.RangeYgridUserStep, _
                Me.RangeYforeColor, Me.RangeYbackColor, Me.RangeYstartDate, Me.RangeYreversed, _
                Me.RangeYtextAlign, Me.RangeYticksOption, Me.RangeYtext, Me.RangeYdisplayFormat, False)
      End Get
    End Property

    ''' <summary>
    ''' Creates a Bitmap with the transparency color.
    ''' </summary><remarks>The transparency color means, everything that will be drawn in the car system
    '''  in this color is invisible and the color of the control or parent background will be shown.</remarks>
    Public Function CreateTransparentImage(ByVal imageWidth As UInt16, ByVal imageHeight As UInt16) As Bitmap Implements Interfaces.ICarSystem.CreateTransparentImage
      ' A new Bitmap uses 32-bit ARGB with every pixel fully transparent. The UInt16 parameters
      ' cap each side at 65535, and a zero size makes the Bitmap constructor throw
      ' ArgumentException.
      Return New Bitmap(CInt(imageWidth), CInt(imageHeight))
    End Function

    ''' <summary>
    ''' The clip rectangle is the base of CarSysBounds while AutoSize is True. It is set to 200 by
    ''' 200 in the constructor.
    ''' </summary>
    Private _clipRectangle As System.Drawing.Rectangle

    Public Overridable Sub SetClipRectangle(ByVal value As Rectangle) Implements Interfaces.ICarSystem.SetClipRectangle
      _clipRectangle = value
    End Sub

    Public Overridable ReadOnly Property ClipRectangle() As Rectangle Implements Interfaces.ICarSystem.ClipRectangle
      Get
        Return _clipRectangle
      End Get
    End Property

#End Region

#Region "RangeX"


    Public Overridable Function SetRangeX(ByVal value As DALDATOR.Framework.Core.Structures.Range) As Boolean Implements Interfaces.ICarSystem.SetRangeX
      ' A Range is first turned into a RangeF by RoundF, then goes through the RangeF overload.
      ' Spread handling and change detection therefore stay in one place.
      Return Me.SetRangeX(value.RoundF)
    End Function

    Public Overridable Function SetRangeY(ByVal value As DALDATOR.Framework.Core.Structures.Range) As Boolean Implements Interfaces.ICarSystem.SetRangeY
      Return Me.SetRangeY(value.RoundF)
    End Function

    Private _rangeX As Structures.RangeF

    Public Overridable Function SetRangeX(ByVal value As Structures.RangeF) As Boolean Implements Interfaces.ICarSystem.SetRangeX

      ' The early return compares the incoming value, with the spread taken off, against the
      ' stored one.
      If _rangeX = value - Me.RangeXspread Then Return False

      ' Storing the value minus the spread lets the RangeX getter, which adds the spread back,
      ' return what the caller passed on a non-reversed axis. If the spread is later changed from
      ' s1 to s2, RangeX shifts by s2 minus s1 without calling SetRangeX again.
      value -= Me.RangeXspread

      _rangeX = value

      Return True

    End Function

    ''' <summary>
    ''' Gets the x range of the car system including the spread.
    ''' </summary><remarks></remarks>
    Public Overridable ReadOnly Property RangeX() As Structures.RangeF Implements Interfaces.ICarSystem.RangeX
      Get
        Dim result As Structures.RangeF
        Try
          ' Reversal happens before the spread is added, so on a reversed axis the spread applies
          ' to the already reversed range.
          If Me.RangeXreversed Then result = _rangeX.Reverse Else result = _rangeX
        Finally
          ' The Finally block adds the spread even when Reverse throws. The exception still
          ' propagates, so the addition changes nothing the caller can see in that case.
          result += Me.RangeXspread
        End Try
        Return result
      End Get
    End Property

    Public Overridable Property RangeXspread() As Structures.RangeF Implements Interfaces.ICarSystem.RangeXspread
      Get
        Return _rangeXspread
      End Get
      Set(ByVal value As Structures.RangeF)
        Call SetRangeXspread(value)
      End Set
    End Property

    Public Overridable Sub SetRangeXspread(ByVal value As Structures.RangeF) Implements Interfaces.ICarSystem.SetRangeXspread
      ' Only the spread is stored. The base X range stays as stored, so the next RangeX read, and
      ' every draw, grid and mouse mapping after it, reflects the new spread at once.
      _rangeXspread = value
    End Sub

    Public Overridable Property RangeXdisplayFormat() As String Implements Interfaces.ICarSystem.RangeXdisplayFormat
      Get
        Return _rangeXdisplayFormat
      End Get
      Set(ByVal value As String)
        Call SetRangeXdisplayFormat(value)
      End Set
    End Property

    Public Overridable Property RangeYdisplayFormat() As String Implements Interfaces.ICarSystem.RangeYdisplayFormat
      Get
        Return _rangeYdisplayFormat
      End Get
      Set(ByVal value As String)
        Call SetRangeYdisplayFormat(value)
      End Set
    End Property

    Public Overridable Function SetRangeXdisplayFormat(ByVal value As String) As Boolean Implements Interfaces.ICarSystem.SetRangeXdisplayFormat
      ' Display formats feed the renderer's text templates. The return value reports a change,
      ' with Nothing and "" counting as equal.
      SetRangeXdisplayFormat = (_rangeXdisplayFormat <> value)
      _rangeXdisplayFormat = value
    End Function

    Public Overridable Function SetRangeYdisplayFormat(ByVal value As String) As Boolean Implements Interfaces.ICarSystem.SetRangeYdisplayFormat
      SetRangeYdisplayFormat = (_rangeYdisplayFormat <> value)
      _rangeYdisplayFormat = value
    End Function


#End Region

#Region "Range Options"


    ' Called only from constructor
    Public Sub CreateInstanceScaling()
      ' Ticks start hidden on both axes, so parameterless DrawRange*ticks calls draw whatever None
      ' produces until an option is set.
      Call Me.SetRangeXticksOption(ScalingTickOption.None) 'by Default, we don't show ticks
      Call Me.SetRangeYticksOption(ScalingTickOption.None) 'by Default, we don't show ticks

      ' Both axes start with MiddleCenter labels. The parameterless scaling overloads read this
      ' stored alignment.
      Call Me.SetRangeXtextAlign(ContentAlignment.MiddleCenter)
      Call Me.SetRangeYtextAlign(ContentAlignment.MiddleCenter)

    End Sub

    Public Overridable Sub SetRangeXticksOption(ByVal value As ScalingTickOption) Implements Interfaces.ICarSystem.SetRangeXticksOption
      _rangeXticksOption = value
    End Sub

    Public Overridable Sub SetRangeYticksOption(ByVal value As ScalingTickOption) Implements Interfaces.ICarSystem.SetRangeYticksOption
      _rangeYticksOption = value
    End Sub

    Public Overridable Sub SetRangeXtextAlign(ByVal value As ContentAlignment) Implements Interfaces.ICarSystem.SetRangeXtextAlign
      _rangeXtextAlign = value
    End Sub

    Public Overridable Sub SetRangeYtextAlign(ByVal value As ContentAlignment) Implements Interfaces.ICarSystem.SetRangeYtextAlign
      _rangeYtextAlign = value
    End Sub


#End Region

#Region "Draw Range scaling text"

    Public Overridable Sub DrawRangeXscaling() Implements Interfaces.ICarSystem.DrawRangeXscaling
      ' The overload chain fills in CarSysForeColor, the stored text alignment, RangeXbackColor
      ' and GetGridsX, then reaches the four-argument overload that does the work.
      DrawRangeXscaling(Me.CarSysForeColor, Me.RangeXtextAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling() Implements Interfaces.ICarSystem.DrawRangeYscaling
      DrawRangeYscaling(Me.CarSysForeColor, Me.RangeYtextAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeXscaling
      DrawRangeXscaling(textForeColor, Me.RangeXbackColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color) Implements Interfaces.ICarSystem.DrawRangeXscaling
      DrawRangeXscaling(textForeColor, Me.RangeXbackColor, Me.RangeXtextAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeXscaling
      DrawRangeXscaling(Me.GetGridsX(), textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeXscaling(ByVal grids As Double(), ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeXscaling

      ' The given colors and alignment are stored before drawing, so later parameterless calls
      ' repeat them. Setting CarSysForeColor also changes the Y scaling color and the title color.
      Call Me.SetCarSysForeColor(textForeColor)
      Call Me.SetRangeXbackColor(backColor)
      Call Me.SetRangeXtextAlign(textAlign)

      ' Label rectangles are computed from the same grids and text template that the renderer
      ' receives for the label text. The unit, font, derived range, start date and format are
      ' passed through so the drawn text matches those rectangles.
      _renderer.DrawScaling(g, CarSysBounds, Axis.X, textForeColor, backColor, textAlign, GetRangeXlabelsRectArray(grids, _renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto)), grids, 0, RangeXunit, Font, RangeX, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto)

    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeYscaling
      DrawRangeYscaling(textForeColor, Me.RangeYbackColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color) Implements Interfaces.ICarSystem.DrawRangeYscaling
      DrawRangeYscaling(textForeColor, Me.RangeYbackColor, Me.RangeYtextAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeYscaling
      DrawRangeYscaling(Me.GetGridsY(), textForeColor, backColor, textAlign)
    End Sub

    Public Overridable Sub DrawRangeYscaling(ByVal grids As Double(), ByVal textForeColor As Color, ByVal backColor As Color, ByVal textAlign As ContentAlignment) Implements Interfaces.ICarSystem.DrawRangeYscaling

      ' As for X, the given colors and alignment are stored first, which also changes
      ' CarSysForeColor for the X scaling and the titles.
      Call Me.SetCarSysForeColor(textForeColor)
      Call Me.SetRangeYbackColor(backColor)
      Call Me.SetRangeYtextAlign(textAlign)

      _renderer.DrawScaling(g, CarSysBounds, Axis.Y, textForeColor, backColor, textAlign, GetRangeYlabelsRectArray(grids, _renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto)), grids, 0, RangeYunit, Font, RangeY, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto)

    End Sub

    Public Overridable Sub DrawRangeXticks(ByVal color As Color) Implements Interfaces.ICarSystem.DrawRangeXticks
      ' Uses the stored RangeXticksOption and grid positions from GetGridsX through the
      ' parameterless GetRangeXticksRectArray.
      _renderer.DrawTicks(g, color, GetRangeXticksRectArray)
    End Sub

    Public Overridable Sub DrawRangeXticks(ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements Interfaces.ICarSystem.DrawRangeXticks
      ' The option must be stored before GetRangeXticksRectArray runs, because the parameterless
      ' overload reads it from the property.
      Call Me.SetRangeXticksOption(tickOption)
      _renderer.DrawTicks(g, color, GetRangeXticksRectArray)
    End Sub

    Public Overridable Sub DrawRangeXticks(ByVal grids As Double(), ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements Interfaces.ICarSystem.DrawRangeXticks
      Call Me.SetRangeXticksOption(tickOption)
      ' The option is stored for later calls and also passed directly together with the caller's
      ' grids.
      _renderer.DrawTicks(g, color, GetRangeXticksRectArray(grids, tickOption))
    End Sub

    Public Overridable Sub DrawRangeYticks(ByVal color As Color) Implements Interfaces.ICarSystem.DrawRangeYticks
      _renderer.DrawTicks(g, color, GetRangeYticksRectArray)
    End Sub

    Public Overridable Sub DrawRangeYticks(ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements Interfaces.ICarSystem.DrawRangeYticks
      Call Me.SetRangeYticksOption(tickOption)
      ' Same order as for X: store the option first, then let the parameterless tick overload read
      ' it.
      _renderer.DrawTicks(g, color, GetRangeYticksRectArray)
    End Sub

    Public Overridable Sub DrawRangeYticks(ByVal grids As Double(), ByVal color As Color, ByVal tickOption As ScalingTickOption) Implements Interfaces.ICarSystem.DrawRangeYticks
      Call Me.SetRangeYticksOption(tickOption)
      _renderer.DrawTicks(g, color, GetRangeYticksRectArray(grids, tickOption))
    End Sub

#End Region

#Region "Get Labels and Ticks Rectangles Arrays"


    Protected Overridable Function GetRangeXlabelsRectArray(ByVal grids As Double(), ByVal textTemplate As String) As Rectangle()
      ' Protected worker for label rectangles. Both derived ranges, the caller's grids and the
      ' text template go to the renderer with the class Font.
      Return _renderer.GetLabels(Axis.X, CarSysBounds, RangeX, RangeY, grids, textTemplate, Font, False)
    End Function

    Public Overridable Function GetRangeXlabelsRectArray() As Rectangle() Implements Interfaces.ICarSystem.GetRangeXlabelsRectArray
      ' Combines GetGridsX with a freshly built X text template, the same pair DrawRangeXscaling
      ' uses.
      Return GetRangeXlabelsRectArray(GetGridsX(), _renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto))
    End Function

    Protected Overridable Function GetRangeYlabelsRectArray(ByVal grids As Double(), ByVal textTemplate As String) As Rectangle()
      Return _renderer.GetLabels(Axis.Y, CarSysBounds, RangeX, RangeY, grids, textTemplate, Font, False)
    End Function

    Public Overridable Function GetRangeYlabelsRectArray() As Rectangle() Implements Interfaces.ICarSystem.GetRangeYlabelsRectArray
      Return GetRangeYlabelsRectArray(GetGridsY(), _renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto))
    End Function

    Public Overridable Function GetRangeYlabelRect() As Rectangle Implements Interfaces.ICarSystem.GetRangeYlabelRect
      ' Returns one label rectangle for the Y axis, sized from the Y text template and the class
      ' Font rather than from a grid list.
      Return _renderer.GetLabelRect(Axis.Y, CarSysBounds, RangeY, _renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto), Font, 0, False)
    End Function

    Public Overridable Function GetRangeXlabelSize(ByVal minSize As Size) As Size
      ' The X label size is measured from the current text template and Font. minSize is passed to
      ' the renderer along with them.
      Return _renderer.GetLabelSize(_renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto), Me.Font, minSize)
    End Function

    Public Overridable Function GetRangeYlabelSize(ByVal minSize As Size) As Size
      Return _renderer.GetLabelSize(_renderer.GetTextTemplate(RangeY, RangeYunit, RangeYstartDate, RangeYdisplayFormat, RangeYgridAuto), Me.Font, minSize)
    End Function

    Public Overridable Function GetRangeXlabelRect() As Rectangle Implements Interfaces.ICarSystem.GetRangeXlabelRect
      Return _renderer.GetLabelRect(Axis.X, CarSysBounds, RangeX, _renderer.GetTextTemplate(RangeX, RangeXunit, RangeXstartDate, RangeXdisplayFormat, RangeXgridAuto), Font, 0, False)
    End Function

    Public Overridable Function GetRangeXticksRectArray() As Rectangle() Implements Interfaces.ICarSystem.GetRangeXticksRectArray
      ' Tick rectangles sit on the grid positions from GetGridsX, with the stored option and both
      ' derived ranges.
      Return _renderer.GetTicks(Axis.X, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeXticksOption, GetGridsX)
    End Function

    Public Overridable Function GetRangeXticksRectArray(ByVal grids As Double()) As Rectangle()
      Return _renderer.GetTicks(Axis.X, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeXticksOption, grids)
    End Function

    Public Overridable Function GetRangeXticksRectArray(ByVal grids() As Double, ByVal tickOption As ScalingTickOption) As Rectangle()
      ' The explicit option overrides the stored one for this call only. Nothing is stored.
      Return _renderer.GetTicks(Axis.X, Me.CarSysBounds, Me.RangeX, Me.RangeY, tickOption, grids)
    End Function

    Public Overridable Function GetRangeYticksRectArray() As Rectangle() Implements Interfaces.ICarSystem.GetRangeYticksRectArray
      ' Y ticks follow the same path, using GetGridsY and RangeYticksOption.
      Return _renderer.GetTicks(Axis.Y, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeYticksOption, GetGridsY)
    End Function

    Public Overridable Function GetRangeYticksRectArray(ByVal grids As Double()) As Rectangle()
      Return _renderer.GetTicks(Axis.Y, Me.CarSysBounds, Me.RangeX, Me.RangeY, Me.RangeYticksOption, grids)
    End Function

    Public Overridable Function GetRangeYticksRectArray(ByVal grids() As Double, ByVal tickOption As ScalingTickOption) As Rectangle()
      Return _renderer.GetTicks(Axis.Y, Me.CarSysBounds, Me.RangeX, Me.RangeY, tickOption, grids)
    End Function

#End Region

#Region "Exception handling"

    Protected Overridable Function HandleException(ByVal sender As Object, ByVal ex As Exception) As Boolean Implements Interfaces.ICarSystem.HandleException

      ' An InvalidOperationException is reported as handled without being forwarded. Every other
      ' exception goes to Basics.HandleException, and True is returned in both cases.
      If TypeOf ex Is InvalidOperationException Then Return True

      Call Basics.HandleException(Me, ex)

      Return True

    End Function

#End Region

  End Class


End Namespace
