Imports DALDATOR.Core.Helper
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms


Partial Public Class CarSystemRenderer
    Implements IDisposableEx

#Region "Fields"
    ''' <summary>
    ''' Set by Dispose(Boolean) and read through IsDisposed; once it is True, a second Dispose call
    ''' skips the release block and only sets it again.
    ''' </summary>
    Private _IsDisposed As Boolean

    ''' <summary>
    ''' Wenn TRUE, wird die anzualysierne Punktmenge für die temporäre Anzeige verkleinert.
    ''' Nicht relevant, wenm die Punktanmenge bei der Erzeugung bereits auf eine max. Menge pro Pixel verkleinert ist (TRUE-State).
    ''' Wenn Mouse over Screen bewegt wird, soll nur zur Zeit gezeichnet werden, wenn diese Propertdy TRUE ist..
    ''' </summary>
    Friend _drawPoints_mouseMovement As Boolean

    ''' <summary>
    ''' Created on first use in drawPoints_drawFlagImage with vertically centred line alignment,
    ''' kept for every later flag caption, and released by Dispose only if it was ever created.
    ''' </summary>
    Private _flagTextStringFormat As StringFormat
    ''' <summary>
    ''' Compared with pointSize in drawPoints_drawEllipses. While it holds its default zero size,
    ''' the private DrawPoints overload that turns pointMarked False into New Size(0, 0) produces no
    ''' dots at all.
    ''' </summary>
    Private _emptyPointSize As Size

    ''' <summary>
    ''' Pixel buffer reused across DrawPoints calls. reDimPointArrayBuffer resizes it only when the
    ''' point count changes and zeroes it each time; in the all-points path the array handed back to
    ''' the caller is this same array, so the next DrawPoints call overwrites what an earlier caller
    ''' received.
    ''' </summary>
    Private _drawPoints_outputPixelPointArray() As Point

    ''' <summary>
    ''' Threshold used twice: the conversion keeps every point when the count is at most
    ''' constMaxPointPerPixel times the number of pixel columns, and the all-points path sets
    ''' pointTraffic when more than constMaxPointPerPixel points share one column.
    ''' </summary>
    Private constMaxPointPerPixel As Integer

    ''' <summary>
    ''' y() uses this one object for both the X and the Y mapping, so X and Y positions depend on
    ''' the same instance.
    ''' </summary>
    Private _linearEqX As New LinearEq
    ''' <summary>
    ''' Released together with _linearEqX in Dispose.
    ''' </summary>
    Private _LinearEqY As New LinearEq

    ''' <summary>
    ''' Optional range handed to y() by GetPositionX; when it differs from _emptyRangeF, its CC is
    ''' applied to the computed pixel column.
    ''' </summary>
    Private _screenPixelValidWidthRangeF As RangeF
    ''' <summary>
    ''' Same role as the width range, but for pixel rows computed by GetPositionY.
    ''' </summary>
    Private _screenPixelValidHeightRangeF As RangeF

    ''' <summary>
    ''' Marker compared by y(): the three-argument y() overload passes it, and y() skips the CC step
    ''' whenever the given range equals it.
    ''' </summary>
    Private _emptyRangeF As RangeF

    ''' <summary>
    ''' Milliseconds per unit from millisecond up to year. The date step tables multiply their
    ''' counts by these factors, and GetGrids compares the chosen step against them to decide which
    ''' calendar fields to strip from the first label; msProMT is four times msProWK and msProYY is
    ''' 365 times msProDD.
    ''' </summary>
    Private Const msProMS As Long = 1
    Private Const msProSS As Long = 1000
    Private Const msProMM As Long = 60000
    Private Const msProHH As Long = 3600000
    Private Const msProDD As Long = 86400000
    Private Const msProWK As Long = 604800000
    Private Const msProMT As Long = 2419200000
    Private Const msProYY As Long = 31536000000

    ''' <summary>
    ''' Each entry is Grid(factor, main, help): mainGrid becomes factor times main and hilpGrid
    ''' factor times help, and the two-argument form uses a tenth of main. New Grid(msProMS, 25,
    ''' 2.5) therefore means a 25 ms step with 2.5 ms minor ticks. The last entry, 1000 ms, equals
    ''' the first seconds entry and is dropped in ctrGridArrayDate.
    ''' </summary>
    Public _gridArray_date__ms As Grid() = {New Grid(msProMS, 1, 0.1),
                                              New Grid(msProMS, 2, 0.2),
                                              New Grid(msProMS, 5, 0.5),
                                              New Grid(msProMS, 10),
                                              New Grid(msProMS, 25, 2.5),
                                              New Grid(msProMS, 50),
                                              New Grid(msProMS, 150, 15),
                                              New Grid(msProMS, 200, 20),
                                              New Grid(msProMS, 250, 25),
                                              New Grid(msProMS, 500, 50),
                                              New Grid(msProMS, 750, 75),
                                              New Grid(msProMS, 1000)}
    ''' <summary>
    ''' Seconds steps: New Grid(msProSS, 15, 1.5) gives mainGrid 15000 and hilpGrid 1500. The
    ''' 60-second entry equals one minute and is dropped when the combined date table is built.
    ''' </summary>
    Public _gridArray_date__ss As Grid() = {New Grid(msProSS, 1, 0.1),
                                              New Grid(msProSS, 2, 0.2),
                                              New Grid(msProSS, 3, 0.3),
                                              New Grid(msProSS, 4, 0.4),
                                              New Grid(msProSS, 5, 0.5),
                                              New Grid(msProSS, 10),
                                              New Grid(msProSS, 15, 1.5),
                                              New Grid(msProSS, 20),
                                              New Grid(msProSS, 30),
                                              New Grid(msProSS, 60, 6)}
    ''' <summary>
    ''' Minute steps built the same way: New Grid(msProMM, 5, 0.5) gives 300000 ms with 30000 ms
    ''' minor ticks. The 60-minute entry is dropped in ctrGridArrayDate.
    ''' </summary>
    Public _gridArray_date__mm As Grid() = {New Grid(msProMM, 1, 0.1),
                                              New Grid(msProMM, 2, 0.2),
                                              New Grid(msProMM, 3, 0.3),
                                              New Grid(msProMM, 4, 0.4),
                                              New Grid(msProMM, 5, 0.5),
                                              New Grid(msProMM, 10),
                                              New Grid(msProMM, 15, 1.5),
                                              New Grid(msProMM, 20),
                                              New Grid(msProMM, 30),
                                              New Grid(msProMM, 60, 6)}
    ''' <summary>
    ''' Hour steps: New Grid(msProHH, 6, 0.6) gives mainGrid 21,600,000 and hilpGrid 2,160,000. The
    ''' 24-hour entry equals one day and is dropped in ctrGridArrayDate.
    ''' </summary>
    Public _gridArray_date__hh As Grid() = {New Grid(msProHH, 1, 0.1),
                                              New Grid(msProHH, 2, 0.2),
                                              New Grid(msProHH, 3, 0.3),
                                              New Grid(msProHH, 4, 0.4),
                                              New Grid(msProHH, 6, 0.6),
                                              New Grid(msProHH, 8, 0.8),
                                              New Grid(msProHH, 12, 1.2),
                                              New Grid(msProHH, 24, 2.4)}
    ''' <summary>
    ''' Day steps; entries without a third argument get a tenth as help step, so New Grid(msProDD,
    ''' 5) gives 432,000,000 ms with 43,200,000 ms, half a day, between minor ticks.
    ''' </summary>
    Public _gridArray_date__dd As Grid() = {New Grid(msProDD, 1, 0.09999999999999999),
                                              New Grid(msProDD, 2),
                                              New Grid(msProDD, 3),
                                              New Grid(msProDD, 4),
                                              New Grid(msProDD, 5),
                                              New Grid(msProDD, 10),
                                              New Grid(msProDD, 15),
                                              New Grid(msProDD, 20),
                                              New Grid(msProDD, 25, 2)}
    ''' <summary>
    ''' Week steps of one to four weeks; New Grid(msProWK, 1) has a help step of 60,480,000 ms.
    ''' </summary>
    Public _gridArray_date__wk As Grid() = {New Grid(msProWK, 1),
                                              New Grid(msProWK, 2),
                                              New Grid(msProWK, 3),
                                              New Grid(msProWK, 4)}
    ''' <summary>
    ''' Month steps of one to twelve msProMT units; New Grid(msProMT, 3) gives 7,257,600,000 ms.
    ''' </summary>
    Public _gridArray_date__mt As Grid() = {New Grid(msProMT, 1),
                                              New Grid(msProMT, 2),
                                              New Grid(msProMT, 3),
                                              New Grid(msProMT, 4),
                                              New Grid(msProMT, 5),
                                              New Grid(msProMT, 6),
                                              New Grid(msProMT, 7),
                                              New Grid(msProMT, 8),
                                              New Grid(msProMT, 9),
                                              New Grid(msProMT, 10),
                                              New Grid(msProMT, 11),
                                              New Grid(msProMT, 12)}
    ''' <summary>
    ''' Year steps; New Grid(msProYY, 10) gives 315,360,000,000 ms and a help step of one msProYY.
    ''' </summary>
    Public _gridArray_date__yy As Grid() = {New Grid(msProYY, 1),
                                              New Grid(msProYY, 2),
                                              New Grid(msProYY, 5),
                                              New Grid(msProYY, 10),
                                              New Grid(msProYY, 25),
                                              New Grid(msProYY, 50),
                                              New Grid(msProYY, 150),
                                              New Grid(msProYY, 200),
                                              New Grid(msProYY, 250),
                                              New Grid(msProYY, 500),
                                              New Grid(msProYY, 750),
                                              New Grid(msProYY, 1000)}

    'gitterweiten für scale
    ''' <summary>
    ''' GetGrid scans _gridArray_scale for number axes and _gridArray_date for date axes, in order.
    ''' </summary>
    Public _gridArray_scale As Grid() = {New Grid(1, 1),
                                              New Grid(1, 5),
                                              New Grid(10, 1),
                                              New Grid(1, 25),
                                              New Grid(10, 5),
                                              New Grid(100, 1),
                                              New Grid(10, 25),
                                              New Grid(100, 5),
                                              New Grid(10, 75),
                                              New Grid(1000, 1),
                                              New Grid(100, 25),
                                              New Grid(1000, 5),
                                              New Grid(100, 75),
                                              New Grid(10000, 1),
                                              New Grid(1000, 25),
                                              New Grid(10000, 5),
                                              New Grid(1000, 75),
                                              New Grid(100000, 1),
                                              New Grid(10000, 25),
                                              New Grid(100000, 5),
                                              New Grid(10000, 75),
                                              New Grid(1000000, 1),
                                              New Grid(100000, 25),
                                              New Grid(1000000, 5),
                                              New Grid(100000, 75),
                                              New Grid(10000000, 1),
                                              New Grid(1000000, 25),
                                              New Grid(10000000, 5),
                                              New Grid(1000000, 75),
                                              New Grid(100000000, 1),
                                              New Grid(10000000, 25),
                                              New Grid(100000000, 5),
                                              New Grid(10000000, 75),
                                              New Grid(1000000000, 1)}
    ''' <summary>
    ''' Filled once by the constructor through ctrGridArrayDate as the concatenation of the
    ''' millisecond, second, minute, hour, day, week, month and year tables in that order; GetGrid
    ''' scans it front to back for date axes.
    ''' </summary>
    Public _gridArray_date As Grid()

    ''' <summary>
    ''' Grid chosen by GetGrid's table scan. GetTicks passes it to the private GetTicks, whose
    ''' hilpGrid decides minor ticks; it keeps its previous value when GetGrid returns early
    ''' (zero-width range or gridCount above 0) or when GetGrids uses a user step.
    ''' </summary>
    Friend _grid As Grid

#End Region

#Region "Public"

#Region "Dispose von IDisposableEx"

    Public ReadOnly Property IsDisposed As Boolean _
    Implements DALDATOR.Core.INTERFACEs.IDisposableEx.IsDisposed
        <DebuggerNonUserCode()>
        Get
            Return _IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' Dispose Method From IDisposableEx.
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The release block runs only on the first call; afterwards the method just sets the flag
        ' again.
        If Not _IsDisposed Then
            ' Only Dispose(True) releases the buffer, the equation objects and the StringFormat;
            ' Dispose(False) marks the object disposed without touching them.
            If disposing Then
                '' ######################################################################## ''
                ''   Vermerk : Managed Ressources => IDisposable                            ''
                '' ######################################################################## ''
                _drawPoints_outputPixelPointArray = Nothing

                ' After this, y() has no LinearEq to call, so any GetPosition or GetCarSys call,
                ' and every drawing method that uses them, cannot run once the renderer is
                ' disposed.
                _linearEqX = Nothing
                _LinearEqY = Nothing
                ' The StringFormat exists only if at least one flag caption was drawn, hence the
                ' check before disposing it.
                If _flagTextStringFormat IsNot Nothing Then
                    _flagTextStringFormat.Dispose()
                    _flagTextStringFormat = Nothing
                End If

            End If

        End If
        ' Set outside both If blocks, so the object counts as disposed even when disposing is
        ' False.
        _IsDisposed = True
    End Sub

    ''' <summary>
    ''' Dispose-Methode von IDisposableEx.
    ''' </summary>
    Public Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose
        ' Derived classes override Dispose(Boolean) to release their own members; the public entry
        ' always passes True and then keeps the finalizer from running.
        Dispose(True)
        ' Den Garbage Collector anweisen seinen Job nicht auszufhren
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "CarSystem Background"

    ''' <summary>
    ''' The entire Screen Area will be filled with the value of backColor parameter.
    ''' If backColor is empty or transparent, nothing happens.
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="backColor"></param>
    Public Overridable Sub DrawEmpty(g As Graphics _
                                     , backColor As Color)

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return

        '' ############################################################################ ''
        ''   Draw
        '' ############################################################################ ''
        Select Case backColor
            ' Color equality compares the stored value and its known-color identity, so only
            ' Color.Transparent itself and Color.Empty are ignored. A color built with FromArgb
            ' and alpha 0 is not equal to Color.Transparent and still reaches Clear, which paints
            ' the whole clip region of g, not a rectangle.
            Case Color.Transparent
                Return
            Case Color.Empty
                Return
            Case Else
                g.Clear(backColor)
        End Select

    End Sub

    ''' <summary>
    ''' Bereich innerhalb rect bekommt als Hintergrundfarbe backColor. Wenn backColor = <see cref="Color.Empty"/> oder <see cref="Color.Transparent"/> => Keine Auswirkung.
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="backColor"></param>
    ''' <param name="rect"></param>
    Public Overridable Sub DrawEmpty(g As Graphics _
                                     , backColor As Color _
                                     , rect As Rectangle)

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return
        ' Zero or negative width or height draws nothing; the same guard appears in most drawing
        ' methods below.
        If rect.Width < 1 Then Return
        If rect.Height < 1 Then Return

        '' ############################################################################ ''
        ''   Draw
        '' ############################################################################ ''
        Select Case backColor
            Case Color.Transparent
                Return
            Case Color.Empty
                Return
            Case Else
                ' Inflate grows the rectangle by one pixel on every side, so a 100×50 rect at
                ' (10,10) is filled as 102×52 from (9,9). That covers the pixel column at
                ' rect.Right and the row at rect.Bottom, where edge lines drawn with the same
                ' rectangle land.
                rect.Inflate(1, 1)
                ' The brush is created per call and disposed by Using.
                Using bB = New SolidBrush(backColor)
                    g.FillRectangle(bB, rect)
                End Using

        End Select

    End Sub

#End Region

#Region "Axis, Grids"
    Public Overridable Sub DrawAxis(g As Graphics _
                         , pen As Pen _
                         , rect As Rectangle _
                         , xRangeCarSys As RangeF _
                         , yRangeCarSys As RangeF)
        ' X first, then Y; each method checks on its own whether its zero line falls inside rect,
        ' so either axis, both or neither may be drawn.
        DrawAxisX(g, pen, rect, xRangeCarSys, yRangeCarSys)
        DrawAxisY(g, pen, rect, xRangeCarSys, yRangeCarSys)
    End Sub

    ''' <summary>
    ''' Zeichnet die X-Achse
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="rect"></param>
    ''' <param name="xRangeCarSys"></param>
    ''' <param name="yRangeCarSys"></param>
    Public Overridable Sub DrawAxisX(g As Graphics _
                                     , pen As Pen _
                                     , rect As Rectangle _
                                     , xRangeCarSys As RangeF _
                                     , yRangeCarSys As RangeF)

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return
        If rect.Width < 1 Then Return
        If rect.Height < 1 Then Return

        '' ############################################################################ ''
        ''   X-Achse horizontal bei Y=0
        '' ############################################################################ ''
        Dim xPos As Integer
        Dim pTop As Point
        ' Value 0 of the Y range is mapped to a pixel row; the X axis is the horizontal line at Y
        ' = 0. GetPositionY pairs the Y range with (Bottom, Top), so the range Min belongs to the
        ' lower edge.
        xPos = GetPositionY(rect, yRangeCarSys, 0)
        pTop = New Point(rect.Left, xPos)
        ' Only the row matters because X is rect.Left. Rectangle.Contains excludes the Bottom row,
        ' so a zero line landing exactly on rect.Bottom is not drawn, nor one above or below rect.
        If Not rect.Contains(pTop) Then Return

        ' DrawLine maps both ends again, from X Min to X Max at value 0, and applies its own
        ' checks on pen color and negative pixels.
        DrawLine(g,
                 pen,
                 rect,
                 xRangeCarSys,
                 yRangeCarSys,
                 xRangeCarSys.Min,
                 0,
                 xRangeCarSys.Max,
                 0)
    End Sub

    ''' <summary>
    ''' Zeichnet die Y-Achse
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="rect"></param>
    ''' <param name="xRangeCarSys"></param>
    ''' <param name="yRangeCarSys"></param>
    Public Overridable Sub DrawAxisY(g As Graphics _
                                     , pen As Pen _
                                     , rect As Rectangle _
                                     , xRangeCarSys As RangeF _
                                     , yRangeCarSys As RangeF)

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return
        If rect.Width < 1 Then Return
        If rect.Height < 1 Then Return

        '' ############################################################################ ''
        ''   Y-Achse vertikal bei X=0
        '' ############################################################################ ''
        Dim xPos As Integer
        Dim pTop As Point
        ' Value 0 of the X range is mapped to a pixel column; the Y axis is the vertical line at X
        ' = 0.
        xPos = GetPositionX(rect, xRangeCarSys, 0)
        pTop = New Point(xPos, rect.Top)
        ' Only the column is tested; a column equal to rect.Right counts as outside because
        ' Contains excludes the right edge.
        If Not rect.Contains(pTop) Then Return

        ' Drawn from Y Max down to Y Min, which with the (Bottom, Top) pairing runs from the upper
        ' edge to the lower one.
        DrawLine(g,
                 pen,
                 rect,
                 xRangeCarSys,
                 yRangeCarSys,
                 0,
                 yRangeCarSys.Max,
                 0,
                 yRangeCarSys.Min)
    End Sub

    ''' <summary>
    ''' Zeichnet alle X-Grids mit dem first Element grid(0).
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="rect"></param>
    ''' <param name="xRangeCarSys"></param>
    ''' <param name="yRangeCarSys"></param>
    ''' <param name="grids"></param>
    Public Overridable Sub DrawGridsX(g As Graphics _
                                      , pen As Pen _
                                      , rect As Rectangle _
                                      , xRangeCarSys As RangeF _
                                      , yRangeCarSys As RangeF _
                                      , grids As Double())
        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return
        If rect.Width < 1 Then Return
        If rect.Height < 1 Then Return

        '' ############################################################################ ''
        ''   Vertikale Grids-Linien über die ganze Höhe
        '' ############################################################################ ''
        Dim xCarSys As Double
        Dim xScreen As Integer
        ' grids holds values in chart units, for example the output of GetGrids. Each value is
        ' mapped to a column and drawn over the full Y range only if the column lies within
        ' rect.Left to rect.Right, so values beyond the visible range draw nothing.
        For Each xCarSys In grids
            xScreen = GetPositionX(rect, xRangeCarSys, xCarSys)
            ' The inline test builds a RangeF from the rectangle edges for each value; DrawLine
            ' then maps the value again for both ends.
            If New RangeF(rect.Left, rect.Right).Contains(xScreen) Then DrawLine(g:=g _
                     , pen:=pen _
                     , rect:=rect _
                     , xRangeCarSys:=xRangeCarSys _
                     , yRangeCarSys:=yRangeCarSys _
                     , x1:=xCarSys _
                     , y1:=yRangeCarSys.Max _
                     , x2:=xCarSys _
                     , y2:=yRangeCarSys.Min)
        Next xCarSys

    End Sub

    ''' <summary>
    ''' Zeichnet alle Y-Grids mit dem first Element grid(0).
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <param name="rect"></param>
    ''' <param name="xRangeCarSys"></param>
    ''' <param name="yRangeCarSys"></param>
    ''' <param name="grids"></param>
    Public Overridable Sub DrawGridsY(g As Graphics _
                                     , pen As Pen _
                                     , rect As Rectangle _
                                     , xRangeCarSys As RangeF _
                                     , yRangeCarSys As RangeF _
                                     , grids As Double())
        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return
        If rect.Width < 1 Then Return
        If rect.Height < 1 Then Return

        '' ############################################################################ ''
        ''   Horizontale Grids-Linien über die ganze Breite
        '' ############################################################################ ''
        Dim yCarSys As Double
        Dim yScreen As Integer
        ' Same as DrawGridsX, but each value becomes a pixel row tested against rect.Top to
        ' rect.Bottom and is drawn across the whole X range.
        For Each yCarSys In grids
            yScreen = GetPositionY(rect, yRangeCarSys, yCarSys)
            If New RangeF(rect.Top, rect.Bottom).Contains(yScreen) Then DrawLine(g:=g _
                     , pen:=pen _
                     , rect:=rect _
                     , xRangeCarSys:=xRangeCarSys _
                     , yRangeCarSys:=yRangeCarSys _
                     , x1:=xRangeCarSys.Min _
                     , y1:=yCarSys _
                     , x2:=xRangeCarSys.Max _
                     , y2:=yCarSys)

        Next yCarSys

    End Sub

#End Region

#Region "Draw Points"

    ''' <summary>
    ''' Draws the Points.
    ''' The off-screen graphics context will be updated in this process.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="bounds">The RangeRectangle.</param>
    ''' <param name="pen">The Pen. This Pen's .Color must not be transparent. Less Points as many Pixels of the Screen.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="pointArrayST">The PointArray.</param>
    ''' <param name="pointStepped"></param>
    ''' <param name="yFlags"></param>
    Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArrayST As STpoint(), pointStepped As Boolean, yFlags As OsiFlagCollection, yFlagFont As Font, yFlagVisible As Boolean) As Point()


        ' Converts each STpoint with its ToPoint, keeping order and count. pointArrayST must not
        ' be Nothing, because its Length is read before any check.
        Dim pointArray As Point()
        ReDim pointArray(pointArrayST.Length - 1)
        Dim i As Integer
        For i = 0 To pointArray.Length - 1
            pointArray(i) = pointArrayST(i).ToPoint()
        Next

        ' pointMarked is passed as False, so this overload never draws dots on the points.
        Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, pointArray, pointStepped, False, yFlags, yFlagFont, yFlagVisible)

    End Function

    ''' <summary>
    ''' Draws the Points.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="bounds">The RangeRectangle.</param>
    ''' <param name="pen">The Pen. This Pen's .Color must not be transparent. Less Points as many Pixels of the Screen.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="pointArray">The PointArray.</param>
    ''' <param name="pointStepped"></param>
    ''' <param name="pointMarked"></param>
    ''' <param name="yFlags"></param>
    Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArray As Point(), pointStepped As Boolean, pointMarked As Boolean, yFlags As OsiFlagCollection, yFlagFont As Font, yFlagVisible As Boolean) As Point()

        ' Passes Nothing for the float array so the core method takes the integer Point path.
        Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, pointArray, Nothing, pointStepped, pointMarked, yFlags, yFlagFont, yFlagVisible)

    End Function

    ''' <summary>
    ''' Draws the Points.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="bounds">The RangeRectangle.</param>
    ''' <param name="pen">The Pen. This Pen's .Color must not be transparent. Less Points as many Pixels of the Screen.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="pointArrayF">The PointArray.</param>
    ''' <param name="pointStepped"></param>
    ''' <param name="pointMarked"></param>
    ''' <param name="yFlags"></param>
    Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArrayF() As OsiPointF, pointStepped As Boolean, pointMarked As Boolean, yFlags As OsiFlagCollection, yFlagFont As Font, yFlagVisible As Boolean) As Point()

        ' Passes Nothing for the integer array; the core method would prefer pointArrayF anyway
        ' whenever it is not Nothing.
        Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, Nothing, pointArrayF, pointStepped, pointMarked, yFlags, yFlagFont, yFlagVisible)

    End Function

    ''' <summary>
    ''' Turns pointMarked into a dot size: True gives 4×4 dots, False gives 0×0, which
    ''' drawPoints_drawEllipses treats as no dots while it equals _emptyPointSize. IIf evaluates
    ''' both New Size arguments before choosing and returns Object, hence the CType.
    ''' </summary>
    Private Function DrawPoints(g As Graphics _
                                , bounds As Rectangle _
                                , pen As Pen _
                                , xRangeCarSys As RangeF _
                                , yRangeCarSys As RangeF _
                                , pointArray As Point() _
                                , pointArrayF() As OsiPointF _
                                , pointStepped As Boolean _
                                , pointMarked As Boolean _
                                , yFlags As OsiFlagCollection _
                                , yFlagFont As Font _
                                , yFlagVisible As Boolean) As Point()

        '' ############################################################################ ''
        ''         Calculations
        '' ############################################################################ ''
        Return DrawPoints(g _
                          , bounds _
                          , pen _
                          , xRangeCarSys _
                          , yRangeCarSys _
                          , pointArray _
                          , pointArrayF _
                          , pointStepped _
                          , CType(IIf(pointMarked, New Size(4, 4), New Size(0, 0)), Size) _
                          , yFlags _
                          , yFlagFont _
                          , yFlagVisible)

    End Function

    ''' <summary>
    ''' Draws the Points.
    ''' The off-screen graphics context will be updated in this process.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="bounds">The RangeRectangle.</param>
    ''' <param name="pen">The Pen. This Pen's .Color must not be transparent. Less Points as many Pixels of the Screen.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="pointArrayF">Wenn nicht Nothing => Genau 1 Eintrag  hat !=Nothing, und wird genommen..</param>
    ''' <param name="pointArray">Wenn nicht Nothing => Genau 1 Eintrag  hat !=Nothing, und wird genommen..</param>
    ''' <param name="pointStepped"></param>
    ''' <param name="pointSize"></param>
    ''' <param name="yFlags"></param>
    Protected Overridable Function DrawPoints(g As Graphics _
                                    , bounds As Rectangle _
                                    , pen As Pen _
                                    , xRangeCarSys As RangeF _
                                    , yRangeCarSys As RangeF _
                                    , pointArray() As Point _
                                    , pointArrayF() As OsiPointF _
                                    , pointStepped As Boolean _
                                    , pointSize As Size _
                                    , yFlags As OsiFlagCollection _
                                    , yFlagFont As Font _
                                    , yFlagVisible As Boolean) As Point()


        '' ############################################################################ ''
        ''         Param-Check
        '' ############################################################################ ''
        If g Is Nothing OrElse pen Is Nothing Then Return New Point() {}

        ' Pen must not be Nothing (checked just above). A pen whose color equals Color.Transparent
        ' or Color.Empty returns an empty array without drawing; a merely semi-transparent color
        ' still draws.
        Dim c As Color = pen.Color
        If c = Color.Transparent OrElse c = Color.Empty Then Return New Point() {}

        If bounds.Width < 1 Then Return New Point() {}
        If bounds.Height < 1 Then Return New Point() {}

        ' At least one source array is required; when both are given, drawF below makes
        ' pointArrayF win.
        If pointArray Is Nothing AndAlso pointArrayF Is Nothing Then Return New Point() {}

        '' ############################################################################ ''
        ''          Vorbereitung
        '' ############################################################################ ''
        Dim yMinPixel As Integer
        ' drawF picks the source array for every later step, so the float and integer paths never
        ' mix within one call.
        Dim drawF As Boolean = pointArrayF IsNot Nothing
        Dim pointLength As Integer = 0
        Dim pointArrayScreen() As Point = Nothing
        If drawF Then
            pointLength = pointArrayF.Length
        Else
            pointLength = pointArray.Length
        End If
        ' An empty source returns a new empty array rather than the shared buffer.
        If pointLength = 0 Then Return New Point() {}

        '' ############################################################################ ''
        ''         Dekl. + In. Flags
        '' ############################################################################ ''
        Dim yFlagList As List(Of Point) = Nothing
        Dim iFlagList As List(Of Integer) = Nothing
        Dim yFlagDetectValue As Single = 0
        Dim yLastValue As Single = 0
        ' Flag tracking is enabled only for a non-empty OsiFlagCollection. Otherwise both lists
        ' stay Nothing, every flag branch in the conversion is skipped, yMinPixel stays 0, and the
        ' detect value stays 0, which is later turned into Integer.MaxValue.
        If yFlags IsNot Nothing AndAlso yFlags.Count > 0 Then

            yFlagList = New List(Of Point)
            iFlagList = New List(Of Integer)
            yFlagDetectValue = yFlags.DetectValue

            ' A NaN DetectValue is replaced by Short.MinValue, -32768, and yMinPixel takes the
            ' same value; yMinPixel is passed on as nNaN, the Y code that pixel points carry for
            ' NaN samples.
            If Single.IsNaN(yFlagDetectValue) Then
                yFlagDetectValue = Short.MinValue
                yMinPixel = yFlagDetectValue
            Else
                ' Otherwise yMinPixel starts at DetectValue and increases by one until
                ' yFlags.Contains reports no flag for it: DetectValue 1000 with flags 1001 and
                ' 1002 ends at 1003. drawPoints_drawFlagImage turns this code back into NaN before
                ' looking up a flag, so it must not equal a real flag key.
                yMinPixel = yFlagDetectValue
                Do
                    yMinPixel += 1
                Loop Until Not yFlags.Contains(yMinPixel)

            End If
        End If

        '' ############################################################################ ''
        ''     Loop Pixel Columns
        '' ############################################################################ ''
        Dim pointTraffic As Boolean = False
        ' Returns pixel points: one per input point in the all-points path, or a thinned list of
        ' up to four points per pixel column plus flag points. It sets pointTraffic when points
        ' crowd into columns and fills yFlagList and iFlagList with the flag points and their
        ' columns.
        pointArrayScreen = drawPoints_covToPixelPointArray(pointArrayF _
                                            , pointArray _
                                            , drawF _
                                            , pointLength _
                                            , bounds _
                                            , xRangeCarSys _
                                            , yRangeCarSys _
                                            , pointTraffic _
                                            , yFlags _
                                            , yFlagDetectValue _
                                            , yFlagList _
                                            , iFlagList _
                                            , yLastValue _
                                            , yMinPixel)

        ' A detect value of exactly 0, which is also its value without flags, becomes
        ' Integer.MaxValue. drawPoints_drawLines then tests Y >= that value, which no pixel row
        ' reaches, so no point is treated as a flag.
        If yFlagDetectValue = 0 Then yFlagDetectValue = Integer.MaxValue

        ' drawPoints_drawLines returns False only for an empty pixel array, for example when the
        ' last point lies left of the first; in that case dots are skipped as well.
        If drawPoints_drawLines(g _
                                , bounds _
                                , xRangeCarSys _
                                , yRangeCarSys _
                                , pen _
                                , yFlagFont _
                                , pointArrayScreen _
                                , pointTraffic _
                                , yFlags _
                                , yFlagVisible _
                                , yFlagList _
                                , iFlagList _
                                , yFlagDetectValue _
                                , yMinPixel _
                                , pointStepped) Then

            drawPoints_drawEllipses(g _
                                    , pen _
                                    , pointArrayScreen _
                                    , pointTraffic _
                                    , pointSize)

        End If

        ' The array is in pixel coordinates and may contain flag points whose Y holds a raw value
        ' or the nNaN code instead of a screen row.
        Return pointArrayScreen

    End Function

    ''' <summary>
    ''' Draws the pixel polyline. Without flags and without stepping it issues one DrawLines call;
    ''' otherwise it walks segment by segment, skips segments between two flag points, draws a flag
    ''' image where a normal point is followed by a flag point, and draws other segments straight or
    ''' stepped. yFlagList is cleared and set to Nothing at the end, which reaches the caller
    ''' through ByRef.
    ''' </summary>
    Private Function drawPoints_drawLines(ByRef g As Graphics _
                                          , rect As Rectangle _
                                          , xRangeCarSys As RangeF _
                                          , yRangeCarSys As RangeF _
                                          , pen As Pen _
                                          , tfont As Font _
                                          , ByRef pixelPointArray() As Point _
                                          , pointTraffic As Boolean _
                                          , yFlags As OsiFlagCollection _
                                          , yFlagVisible As Boolean _
                                          , ByRef yFlagList As List(Of Point) _
                                          , ByRef iFlagList As List(Of Integer) _
                                          , ByRef yFlagDetectValue As Single _
                                          , nNaN As Integer _
                                          , ByRef pointStepped As Boolean) As Boolean

        '' #############################################################################################################################################################
        ''       Param.Check   
        '' #############################################################################################################################################################
        If pixelPointArray.Length = 0 Then Return False

        '' #############################################################################################################################################################
        ''       Wenn pixelPointArray.Length = 1  =>  nur einen Punkt zeichnen und return
        '' #############################################################################################################################################################
        Dim p1, p2 As Point
        Dim bg As SolidBrush
        Dim p1IsFlag, p2IsFlag As Boolean
        ' A single point is drawn as a 1×1 filled rectangle with the pen's brush, because
        ' DrawLines needs at least two points.
        If pixelPointArray.Length = 1 Then
            g.FillRectangle(pen.Brush, New Rectangle(pixelPointArray(0).X, pixelPointArray(0).Y, 1, 1))

        Else
            '' #############################################################################################################################################################
            ''       Linien zeichnen. Wenn yFlagList keine IOsiFlagData enthaelt, wird die ganz Linie in einem aufruf g.DrawLines gezeichent.
            '' #############################################################################################################################################################
            If pointStepped Then
            ElseIf yFlagList Is Nothing OrElse yFlagList.Count = 0 Then
                ' Fast path: with no flag points and no stepping, the whole series is one
                ' DrawLines call and the method returns True here.
                g.DrawLines(pen, pixelPointArray)
                Return True
            End If

            '' #############################################################################################################################################################
            ''       Linien zeichnen: Wenn yFlagList IOsiFlagData enthaelt.
            '' #############################################################################################################################################################
            bg = New SolidBrush(Color.FromArgb(100, pen.Color))
            ' bg is the pen color at alpha 100, used to fill flag circles; the Finally disposes it
            ' even when a drawing call throws.
            Try

                For i = 0 To pixelPointArray.Length - 2

                    p1 = pixelPointArray(i + 0)
                    p2 = pixelPointArray(i + 1)

                    ' The sign of the detect value chooses the flag side: a non-negative value
                    ' marks points whose Y is at or above it, a negative value points at or below
                    ' it. Flag points keep their raw Y value or the nNaN code, so this compares
                    ' values, not screen rows.
                    If yFlagDetectValue >= 0 Then
                        p1IsFlag = p1.Y >= yFlagDetectValue
                        p2IsFlag = p2.Y >= yFlagDetectValue
                    Else
                        p1IsFlag = p1.Y <= yFlagDetectValue
                        p2IsFlag = p2.Y <= yFlagDetectValue
                    End If
                    ' A point also needs its pixel column in iFlagList to count as a flag. An
                    ' ordinary screen row, say 1050 in a tall rectangle with detect value 1000, is
                    ' thus not mistaken for a flag value.
                    p1IsFlag = p1IsFlag AndAlso iFlagList.Contains(pixelPointArray(i + 0).X)
                    p2IsFlag = p2IsFlag AndAlso iFlagList.Contains(pixelPointArray(i + 1).X)

                    ' Two flag points in a row draw no segment between them.
                    If p1IsFlag AndAlso p2IsFlag Then
                        ''did nothing

                    ElseIf p1IsFlag OrElse p2IsFlag Then
                        ' Flags ausgeben
                        If Not yFlagVisible Then Continue For

                        ' Only the step from a normal point into a flag point produces a flag;
                        ' leaving a flag (flag followed by normal point) draws nothing for that
                        ' segment.
                        If p1IsFlag AndAlso Not p2IsFlag Then
                            Continue For

                        ElseIf p2IsFlag AndAlso Not p1IsFlag Then
                            ' The flag point goes first and the preceding normal point second;
                            ' drawPoints_drawFlagImage draws the connecting line itself at the
                            ' normal point's height.
                            drawPoints_drawFlagImage(g _
                                                     , xRangeCarSys _
                                                      , yRangeCarSys _
                                                      , pen _
                                                      , tfont _
                                                      , bg _
                                                      , pointTraffic _
                                                      , yFlags _
                                                      , p2 _
                                                      , p1 _
                                                      , value2FlagRelation.valueLeftToFlag _
                                                      , nNaN)

                            Continue For
                        End If

                    Else
                        ' Stepped mode draws a horizontal run at p1's height to p2's column, then
                        ' a vertical jump: from (10,50) to (20,80) it draws (10,50)-(20,50) and
                        ' (20,50)-(20,80).
                        If pointStepped Then
                            g.DrawLine(pen, p1.X, p1.Y, p2.X, p1.Y)
                            g.DrawLine(pen, p2.X, p1.Y, p2.X, p2.Y)
                        Else
                            g.DrawLine(pen, p1.X, p1.Y, p2.X, p2.Y)
                        End If


                    End If

                Next

            Finally
                ' bg is assigned before the Try, so it is never Nothing here when flags are being
                ' processed.
                If bg IsNot Nothing Then bg.Dispose()

            End Try

        End If

        '' ############################################################################################################################################################
        ''               Finish. 
        '' ############################################################################################################################################################
        If yFlagList IsNot Nothing Then yFlagList.Clear()
        ' Nulls the caller's list reference through ByRef, so flag points of this call are not
        ' carried into the next one.
        yFlagList = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Tells drawPoints_drawFlagImage on which side of the flag the normal point lies;
    ''' valueLeftToFlag shifts the flag image half a flag width to the left.
    ''' </summary>
    Private Enum value2FlagRelation
        valueRightToFlag = 0 'Points have a bigger value as flag-points
        valueLeftToFlag = 1 'Points have a smaller value as flag-points
    End Enum

    ''' <summary>
    ''' Draws one flag where a series enters a flag value: a horizontal line from the normal point
    ''' to the flag column, then, according to the OsiFlagParam bits in flag.Visible, a circle, an
    ''' image above it and a caption beside the image.
    ''' </summary>
    Private Sub drawPoints_drawFlagImage(g As Graphics _
                                         , xRangeCarSys As RangeF _
                                         , yRangeCarSys As RangeF _
                                         , pen As Pen _
                                         , font As Font _
                                         , lightBrush As Brush _
                                         , pointTraffic As Boolean _
                                         , yFlags As OsiFlagCollection _
                                         , pFlag As Point _
                                         , pValue As Point _
                                         , relation As value2FlagRelation _
                                         , nNaN As Integer)

        ' With pointTraffic set (crowded or thinned series) nothing is drawn, not even the
        ' connecting line.
        If pointTraffic Then Return

        ' Diameter in pixels of the flag circle; half of it, 8, centres the circle on the flag
        ' point.
        Dim nFlagSize As Integer = 16
        Dim boolDebug As Boolean = False

        Dim _fRelX As Integer = pFlag.X
        Dim flagSizeHalf As Integer
        Dim flagRect As Rectangle
        Dim textRect As Rectangle

        '' #############################################################################################################################################################
        ''       Y-Value <=> Y-Key der Flagliste ermitteln
        '' #############################################################################################################################################################
        Dim value As Single = pFlag.Y
        ' The nNaN code is turned back into NaN so yFlags.Flag looks up the entry for missing
        ' values; any other Y is the raw flag value.
        If value = nNaN Then value = Single.NaN
        Dim flag As OsiFlagData = yFlags.Flag(value)
        ' Without a matching flag entry nothing is drawn, including the connecting line.
        If flag Is Nothing Then Return

        ' The flag is placed at the normal point's height, so the connecting line is horizontal
        ' and the circle, image and caption are positioned from that row.
        pFlag.Y = pValue.Y
        g.DrawLine(pen, pValue.X, pValue.Y, pFlag.X, pFlag.Y)

        '' #############################################################################################################################################################
        ''       Wenn kein Flag gezeichnet werden muss => Finish
        '' #############################################################################################################################################################
        If flag.Visible = OsiFlagParam.NichtSichtbar Then Return

        '' #############################################################################################################################################################
        ''       Die Flag-Boxen ermitteln.
        '' #############################################################################################################################################################
        flagSizeHalf = nFlagSize / 2
        ' A 16×16 box centred on the flag point: flag (100,40) gives a box from (92,32) to
        ' (108,48).
        flagRect = New Rectangle(pFlag.X - flagSizeHalf, pFlag.Y - flagSizeHalf, nFlagSize, nFlagSize)

        '' #############################################################################################################################################################
        ''       Den Flag-Punkt zeichnen
        '' #############################################################################################################################################################
        If flag.Visible And OsiFlagParam.kreisSichtbar Then
            ' Smoothing is switched to HighQuality only for the circle and restored afterwards, so
            ' later drawing on g keeps the caller's setting.
            Dim sNow As Drawing2D.SmoothingMode = g.SmoothingMode
            g.SmoothingMode = SmoothingMode.HighQuality
            g.FillEllipse(lightBrush, flagRect)
            g.DrawEllipse(pen, flagRect)
            g.SmoothingMode = sNow

        End If

        '' #############################################################################################################################################################
        ''       Das Image - evtl ergänzen
        '' #############################################################################################################################################################
        Dim bImage As Bitmap = flag.Image
        ' The image offset starts one flag height, 16 pixels, above the flag point;
        ' valueLeftToFlag also moves it 8 pixels left.
        Dim _imgRelativeLocation As Point
        _imgRelativeLocation.Y = -flagRect.Height '' Offset
        If relation = value2FlagRelation.valueLeftToFlag Then
            _imgRelativeLocation.X -= flagRect.Width / 2  'Halber flagrect draüfschieben
        End If

        ' iRect stays empty unless an image is drawn; the caption code below uses that to decide
        ' whether to build its own anchor box.
        Dim iRect As Rectangle
        ' And is bitwise here, so each OsiFlagParam bit (circle, image, caption) is tested on its
        ' own.
        If flag.Visible And OsiFlagParam.imageSichtbar Then
            If BitmapEx.IsNotEmptyOrNull(bImage) Then

                ' The image is raised by its own height so its bottom edge sits 16 pixels above
                ' the flag: a 20-pixel-high image at flag (100,40) is drawn at (92,4).
                _imgRelativeLocation.Y -= bImage.Height
                iRect.Location = pFlag + _imgRelativeLocation
                iRect.Size = bImage.Size
                ' DrawImage with only a location draws the bitmap at its own size.
                g.DrawImage(bImage, iRect.Location)

            End If
        End If

        '' #############################################################################################################################################################
        ''       Den Text finden und ausgeben
        '' #############################################################################################################################################################
        Dim sText As String = flag.Text
        Dim tSizeGross As Size
        If (flag.Visible And OsiFlagParam.CaptionSichtbar) AndAlso Not String.IsNullOrEmpty(sText) Then

            Dim iTextRenderingHintNow As TextRenderingHint
            ' The caption box is the measured text enlarged by 20 percent each way, converted to
            ' whole pixels: 50×14 becomes 60×17 (10 and 2.8 rounded to 3).
            Dim tSize As Size = TextRenderer.MeasureText(sText, font)
            tSizeGross = tSize + New Size(tSize.Width * 0.2, tSize.Height * 0.2)

            ' Without an image, a box of width 0 and height 16 is placed above the flag, raised
            ' further by the caption height when that is taller, so the caption sits where an
            ' image would have been.
            If iRect = EmptyRectangle Then
                ''#######################################################################################################################################
                ''   Bild ist nicht sichtbar.
                ''   Rectangle für Caption berechnen
                ''#######################################################################################################################################
                Dim emptyImage As New Size(0, nFlagSize)

                '' ############################################################################ ''
                ''   evtl. Höherer Rectangle und Offset korrigieren
                '' ############################################################################ ''
                If tSizeGross.Height > emptyImage.Height Then
                    ' With a caption 17 high the offset becomes -16 - 17 = -33, so the box starts
                    ' 33 pixels above the flag row.
                    _imgRelativeLocation.Y -= tSizeGross.Height
                Else
                    _imgRelativeLocation.Y -= emptyImage.Height
                End If

                iRect.Location = pFlag + _imgRelativeLocation
                iRect.Size = emptyImage

            End If
            ''########################################################################### Text rechts neben dem Bild
            textRect.Location = iRect.Location + New Point(iRect.Width, 0)
            textRect.Size = tSizeGross
            ''########################################################################### correct size
            If iRect.Height > textRect.Height Then
                ' If the image is taller, the caption takes its height; otherwise the caption is
                ' moved up by half the difference so both share a centre line: image 16 high,
                ' caption 20 high moves the caption up 2.
                textRect.Size = New Size(textRect.Width, iRect.Height)
            Else
                textRect.Location -= New Point(0, (textRect.Height - iRect.Height) / 2)
            End If

            iTextRenderingHintNow = g.TextRenderingHint
            ' Created once and kept in the field for all later captions; Dispose releases it.
            If _flagTextStringFormat Is Nothing Then
                _flagTextStringFormat = New System.Drawing.StringFormat
                _flagTextStringFormat.LineAlignment = Drawing.StringAlignment.Center
            End If

            ' Antialiased text only for the caption; the previous hint is restored right after.
            g.TextRenderingHint = TextRenderingHint.AntiAlias
            g.DrawString(sText, font, pen.Brush, textRect, _flagTextStringFormat)
            g.TextRenderingHint = iTextRenderingHintNow

        End If

        '' #############################################################################################################################################################
        ''           DEBUG
        '' #############################################################################################################################################################
        If boolDebug Then
            ' boolDebug is a local set to False; turning it True outlines the flag, image and
            ' caption boxes in black for layout checks.
            g.DrawRectangle(Pens.Black, flagRect)
        End If
        If boolDebug Then
            g.DrawRectangle(Pens.Black, iRect)
        End If
        If boolDebug Then
            g.DrawRectangle(Pens.Black, textRect)
        End If

        '' #############################################################################################################################################################
        ''           Disposal
        '' #############################################################################################################################################################
        bImage = Nothing
        flag = Nothing

    End Sub

    ''' <summary>
    ''' Draws a filled dot of pointSize centred on every point of the pixel array, including flag
    ''' points from the thinned path.
    ''' </summary>
    Private Sub drawPoints_drawEllipses(ByRef g As Graphics _
                                        , ByRef pen As Pen _
                                        , ByRef pixelPointArray() As Point _
                                        , pointTraffic As Boolean _
                                        , ByRef pointSize As Size)

        '' #############################################################################################################################################################
        ''       Param.Check
        '' #############################################################################################################################################################
        If pointTraffic AndAlso _drawPoints_mouseMovement Then Return
        ' Dots are skipped while the series is crowded and the mouse is moving (see
        ' _drawPoints_mouseMovement), and whenever pointSize equals _emptyPointSize.
        If pointSize = _emptyPointSize Then Return

        '' #############################################################################################################################################################
        ''       Ellipsen zeichnen
        '' #############################################################################################################################################################
        Dim w2, h2 As Integer
        Dim eRect As Rectangle
        Dim p As Point
        Dim s As Drawing2D.SmoothingMode

        ' Half sizes centre the dot box: a 4×4 dot at (50,60) is the rectangle (48,58,4,4).
        w2 = pointSize.Width / 2
        h2 = pointSize.Height / 2

        ' Smoothing is raised for round dots and restored after the loop.
        s = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.HighQuality
        For Each p In pixelPointArray
            eRect = New Rectangle(p.X - w2, p.Y - h2, pointSize.Width, pointSize.Height)
            g.FillEllipse(pen.Brush, eRect)
        Next p
        g.SmoothingMode = s

    End Sub

    ''' <summary>
    ''' Converts the source points to pixels in pixelPointArray, resized to pointArrayLength with
    ''' ReDim Preserve, and draws them as a 6-pixel-wide line at alpha 50 as a halo. It changes the
    ''' pen object it is given.
    ''' </summary>
    Private Sub drawPoints_PointMarked(ByRef pixelPointArray() As Point _
                                       , ByRef g As Graphics _
                                       , pointArrayLength As Integer _
                                       , ByRef pen As Pen _
                                       , ByRef pointArrayF() As PointF _
                                       , ByRef pointArray() As Point _
                                       , isPointF As Boolean _
                                       , rect As Rectangle _
                                       , xRangeCarSys As RangeF _
                                       , yRangeCarSys As RangeF)
        Dim i As Integer
        ' ReDim Preserve keeps existing entries and creates a new array whose reference reaches
        ' the caller through ByRef.
        ReDim Preserve pixelPointArray(pointArrayLength - 1)
        For i = 0 To pointArrayLength - 1
            If isPointF Then
                pixelPointArray(i).X = GetPositionX(rect, xRangeCarSys, pointArrayF(i).X)
                pixelPointArray(i).Y = GetPositionY(rect, yRangeCarSys, pointArrayF(i).Y)
            Else
                pixelPointArray(i).X = GetPositionX(rect, xRangeCarSys, pointArray(i).X)
                pixelPointArray(i).Y = GetPositionY(rect, yRangeCarSys, pointArray(i).Y)
            End If
        Next i
        ' Only alpha changes on the color; R, G and B are kept, so a red pen draws a faint red
        ' band.
        pen.Width = 6
        pen.Color = Color.FromArgb(50, pen.Color.R, pen.Color.G, pen.Color.B)
        g.DrawLines(pen, pixelPointArray)
        ' Restoring sets alpha 255 and width 1, not the values the pen had before the call.
        pen.Color = Color.FromArgb(255, pen.Color.R, pen.Color.G, pen.Color.B)
        pen.Width = 1
    End Sub


#Region "drawPoints_covToPixelPointArray"

    ''' <summary>
    ''' Chooses between keeping every point and thinning. The pixel span from the first to the last
    ''' point, times constMaxPointPerPixel, is the number of points allowed; a longer series sets
    ''' pointTraffic and goes through the per-column reduction.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray(ByRef pointArrayF() As OsiPointF _
                                                     , ByRef pointArray() As Point _
                                                     , isPointF As Boolean _
                                                     , pointArrayLength As Integer _
                                                     , rect As Rectangle _
                                                     , xRangeCarSys As RangeF _
                                                     , yRangeCarSys As RangeF _
                                                     , ByRef pointTraffic As Boolean _
                                                     , ByRef yFlags As OsiFlagCollection _
                                                     , ByRef yFlagDetectValue As Single _
                                                     , ByRef yFlagList As List(Of Point) _
                                                     , ByRef iFlagList As List(Of Integer) _
                                                     , ByRef yLastValue As Single _
                                                     , nNaN As Integer) As Point()

        '' ############################################################################ ''
        ''   REinit 
        '' ############################################################################ ''
        Dim outputPixelPointArray() As Point = drawPoints_covToPixelPointArray_reDimPointArrayBuffer(pointArrayLength)


        '' ############################################################################ ''
        ''   Pixelwerte X-Achse für die erste und die letze Punkt ermitteln 
        ''   xS = start - iE = Ende, xDelta = Differenz der Pixels zwischen iE und iS
        '' ############################################################################ ''
        Dim xS, xE, xDelta As Integer
        ' Only the first and last points are mapped, so the points are expected in ascending X
        ' order; points whose X maps to columns 10 and 209 give xDelta 200.
        drawPoints_covToPixelPointArray_xAxisData(xS, xE, xDelta, rect, xRangeCarSys, isPointF, pointArrayF, pointArray)
        ' A last point mapping left of the first gives xDelta 0 or below and an empty result, so
        ' nothing is drawn.
        If xDelta <= 0 Then Return New Point() {} '' Die Datenrate ist immer groesser als 0 d.H. xDelta immer groesser als 0.


        '' ############################################################################ ''
        ''   Wenn pointArrayLength <= xDeltamax => Keine Punktverdichtung notwendig. Alle Punkte sind zu zeichnen.
        ''   Test (constMaxPointPerPixel * xDelta) = maxANzahl an anzuzeigenden Punkten.
        '' ############################################################################ ''
        If pointArrayLength <= constMaxPointPerPixel * xDelta Then

            ''=> Nichts verdichten. Alle Punkte übernehmen
            Return drawPoints_covToPixelPointArray_allPoints(outputPixelPointArray _
                                                              , pointArrayF _
                                                              , pointArray _
                                                              , isPointF _
                                                              , pointArrayLength _
                                                              , rect _
                                                              , xRangeCarSys _
                                                              , yRangeCarSys _
                                                              , pointTraffic _
                                                              , yFlags _
                                                              , yFlagDetectValue _
                                                              , yFlagList _
                                                              , iFlagList _
                                                              , yLastValue _
                                                              , nNaN)

        Else
            '' ############################################################################ ''
            '' ############################################################################ ''
            pointTraffic = True
            ' Thinning keeps per pixel column at most the first, the minimum, the maximum and the
            ' last value, plus flag points. If constMaxPointPerPixel is 2, 1000 points over 200
            ' columns exceed the 400 allowed and take this path.
            Return drawPoints_covToPixelPointArray_dimPoints(outputPixelPointArray _
                                               , pointArrayF _
                                               , pointArray _
                                               , isPointF _
                                               , pointArrayLength _
                                               , rect _
                                               , xRangeCarSys _
                                               , yRangeCarSys _
                                               , yFlags _
                                               , yFlagDetectValue _
                                               , yFlagList _
                                               , iFlagList _
                                               , yLastValue _
                                               , nNaN _
                                               , xS _
                                               , xE _
                                               , xDelta)

        End If


    End Function

    ''' <summary>
    ''' Reuses the field array when its length already equals the point count; otherwise ReDim
    ''' Preserve resizes it. Every entry is then reset to (0,0), because the column search marks
    ''' converted entries with Y = -1 and must not find marks left by an earlier call.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray_reDimPointArrayBuffer(pointArrayLength As Integer) As Point()
        If _drawPoints_outputPixelPointArray Is Nothing OrElse _drawPoints_outputPixelPointArray.Length <> pointArrayLength Then
            ReDim Preserve _drawPoints_outputPixelPointArray(pointArrayLength - 1)
        End If
        Dim i As Integer
        For i = 0 To _drawPoints_outputPixelPointArray.Length - 1
            _drawPoints_outputPixelPointArray(i).X = 0
            _drawPoints_outputPixelPointArray(i).Y = 0
        Next
        Return _drawPoints_outputPixelPointArray
    End Function

    '' #########################################################################################################################################################
    ''       Hier lediglich die Pixelwerte X-Achse für die erste und die letze Punkt ermitteln.
    ''       xE = Ende, xS = Start, xD = Differenz der Pixels zwischen xE und xS
    '' #########################################################################################################################################################
    Private Sub drawPoints_covToPixelPointArray_xAxisData(ByRef xS As Integer, ByRef xE As Integer, ByRef xD As Integer _
                                        , rect As Rectangle _
                                        , xRangeCarSys As RangeF _
                                        , isPointF As Boolean _
                                        , ByRef pointArrayF() As OsiPointF _
                                        , ByRef pointArray() As Point)
        If isPointF Then xS = GetPositionX(rect, xRangeCarSys, pointArrayF(0).X)
        If Not isPointF Then xS = GetPositionX(rect, xRangeCarSys, pointArray(0).X)
        If isPointF Then xE = GetPositionX(rect, xRangeCarSys, pointArrayF(pointArrayF.Length - 1).X)
        If Not isPointF Then xE = GetPositionX(rect, xRangeCarSys, pointArray(pointArray.Length - 1).X)

        ' Inclusive column count: columns 10 to 12 give 3.
        xD = xE - xS + 1
    End Sub


    '' #########################################################################################################################################################
    ''       All Points
    '' #########################################################################################################################################################
    Private Function drawPoints_covToPixelPointArray_allPoints(ByRef outputPixelPointArray() As Point _
                                                               , ByRef pointArrayF() As OsiPointF _
                                                               , ByRef pointArray() As Point _
                                                               , isPointF As Boolean _
                                                               , pointArrayLength As Integer _
                                                               , rect As Rectangle _
                                                               , xRangeCarSys As RangeF _
                                                               , yRangeCarSys As RangeF _
                                                               , ByRef pointTraffic As Boolean _
                                                               , ByRef yFlags As OsiFlagCollection _
                                                               , ByRef yFlagDetectValue As Single _
                                                               , ByRef yFlagList As List(Of Point) _
                                                               , ByRef iFlagList As List(Of Integer) _
                                                               , ByRef yLastValue As Single _
                                                               , nNaN As Integer)
        Dim p As Point
        ' Starting at Integer.MinValue means the first point never counts as sharing the previous
        ' point's column.
        Dim pIndexS As New Point(Integer.MinValue, Integer.MinValue)
        Dim xIdentCounter As Integer = 0
        p = New Point() ''Punkt Start
        ' X is mapped directly; Y goes through drawPoints_getPositionY, which returns the raw
        ' value or the nNaN code for flag values instead of a screen row.
        For i = 0 To pointArrayLength - 1

            If isPointF Then
                p.X = GetPositionX(rect, xRangeCarSys, pointArrayF(i).X)
                p.Y = drawPoints_getPositionY(rect _
                                              , yRangeCarSys _
                                              , p.X _
                                              , pointArrayF(i).Y _
                                              , yFlags _
                                              , yFlagDetectValue _
                                              , yFlagList _
                                              , iFlagList _
                                              , yLastValue _
                                              , nNaN)
            Else
                p.X = GetPositionX(rect, xRangeCarSys, pointArray(i).X)
                p.Y = drawPoints_getPositionY(rect _
                                              , yRangeCarSys _
                                              , p.X _
                                              , pointArray(i).Y _
                                              , yFlags _
                                              , yFlagDetectValue _
                                              , yFlagList _
                                              , iFlagList _
                                              , yLastValue _
                                              , nNaN)
            End If

            '' #########################################################################################################################################################
            '' Hier Punktverdichtung in den gleichen Pixels erkennen : pointTraffic=true
            '' #########################################################################################################################################################

            outputPixelPointArray(i) = p
            ' Crowding check: xIdentCounter counts further points in the same column, and when the
            ' column changes pointTraffic becomes True if the count exceeded constMaxPointPerPixel
            ' - 1. If constMaxPointPerPixel is 3, four points in one column give count 3 > 2. Once
            ' True it stays True and counting stops.
            If Not pointTraffic Then
                If p.X = pIndexS.X Then
                    xIdentCounter += 1
                Else
                    pointTraffic = xIdentCounter > constMaxPointPerPixel - 1
                    xIdentCounter = 0
                End If
                pIndexS = p
            End If
        Next
        Return outputPixelPointArray
    End Function

    ''' <summary>
    ''' Two passes: xScann finds, for every pixel column, the first and last index of the points
    ''' mapping into it; yScann reduces each such index range to a few pixel points and collects
    ''' flag points.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray_dimPoints(ByRef outputPixelPointArray() As Point _
                                                   , ByRef pointArrayF() As OsiPointF _
                                                   , ByRef pointArray() As Point _
                                                   , isPointF As Boolean _
                                                   , pointArrayLength As Integer _
                                                   , rect As Rectangle _
                                                   , xRangeCarSys As RangeF _
                                                   , yRangeCarSys As RangeF _
                                                   , ByRef yFlags As OsiFlagCollection _
                                                   , ByRef yFlagDetectValue As Single _
                                                   , ByRef yFlagList As List(Of Point) _
                                                   , ByRef iFlagList As List(Of Integer) _
                                                    , ByRef yLastValue As Single _
                                                   , nNaN As Integer _
                                                   , xS As Integer _
                                                   , xE As Integer _
                                                   , xD As Integer) As Point()

        ' One entry per pixel column, holding (first index, last index) or (-1,-1) for an empty
        ' column.
        Dim iArray() As Point
        iArray = drawPoints_covToPixelPointArray_dimPoints_xScann(outputPixelPointArray _
                                                   , pointArrayF _
                                                   , pointArray _
                                                   , isPointF _
                                                   , pointArrayLength _
                                                   , rect _
                                                   , xRangeCarSys _
                                                   , yRangeCarSys _
                                                   , yFlags _
                                                   , yFlagDetectValue _
                                                   , yFlagList _
                                                   , yLastValue _
                                                   , xS _
                                                   , xE _
                                                   , xD)

        Return drawPoints_covToPixelPointArray_dimPoints_yScann(outputPixelPointArray _
                                           , pointArrayF _
                                           , pointArray _
                                           , isPointF _
                                           , pointArrayLength _
                                           , rect _
                                           , xRangeCarSys _
                                           , yRangeCarSys _
                                           , yFlags _
                                           , yFlagDetectValue _
                                           , yFlagList _
                                           , iFlagList _
                                           , yLastValue _
                                           , nNaN _
                                           , iArray)

    End Function

    ''' <summary>
    ''' Builds the thinned point list column by column. For each column it peels flag values off
    ''' both ends, reduces the rest to first, minimum, maximum and last, and appends the column's
    ''' flag points afterwards. The result replaces the caller's output array through ByRef.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray_dimPoints_yScann(ByRef outputPixelPointArray() As Point _
                                               , ByRef pointArrayF() As OsiPointF _
                                               , ByRef pointArray() As Point _
                                               , isPointF As Boolean _
                                               , pointArrayLength As Integer _
                                               , rect As Rectangle _
                                               , xRangeCarSys As RangeF _
                                               , yRangeCarSys As RangeF _
                                               , ByRef yFlags As OsiFlagCollection _
                                               , ByRef yFlagDetectValue As Single _
                                               , ByRef yFlagList As List(Of Point) _
                                               , ByRef iFlagList As List(Of Integer) _
                                               , ByRef yLastValue As Single _
                                               , nNaN As Integer _
                                               , ByRef iArray() As Point) As Point()

        ' Collects the thinned pixel points in column order; it becomes the returned array.
        Dim p As New List(Of Point)
        Dim iIndexEmpty As New Point(-1, -1)
        Dim xPixel As Integer
        Dim y_EndLast As Single
        Dim yT As Single
        Dim yValue As Single
        Dim pFlagNaN As List(Of Point) = Nothing
        Dim yEndLastNaN, yIsNaN As Boolean
        Dim iEnd As Integer
        Dim iStart As Integer

        ' pFlagNaN exists only with flag tracking on. It buffers one column's flag points, which
        ' are appended to p and yFlagList after the column's regular points.
        If yFlagList IsNot Nothing Then pFlagNaN = New List(Of Point)
        yEndLastNaN = False
        yIsNaN = False
        ' Empty columns, stored as (-1,-1), are skipped entirely.
        For ii = 0 To iArray.Length - 1
            yIsNaN = False
            yEndLastNaN = False
            If iArray(ii) <> iIndexEmpty Then
                '' Index der nächsten x-Werte
                xPixel = outputPixelPointArray(iArray(ii).X).X
                ' iEnd takes the column's first index and iStart its last, as stored by xScann (X
                ' = first, Y = last).
                iEnd = iArray(ii).X
                iStart = iArray(ii).Y
                ' One pass normally; the loop repeats only while a flag value sits at either end:
                ' a flag at the first index moves iEnd forward, a flag at the last index moves
                ' iStart back. It stops when both ends hold normal values (then the reduction runs
                ' once) or when the indices meet.
                Do
                    '' Anfang - Ende des ersten und letzten Element der gleichen Pixel-X-Werte
                    If isPointF Then
                        ' After iStart moved only the new last value yT is re-read, after iEnd
                        ' moved only the new first value; the first pass reads both.
                        If yEndLastNaN Then
                            yT = pointArrayF(iStart).Y
                        ElseIf yIsNaN Then
                            y_EndLast = pointArrayF(iEnd).Y
                        Else
                            y_EndLast = pointArrayF(iEnd).Y
                            yT = pointArrayF(iStart).Y
                        End If
                    Else
                        If yEndLastNaN Then
                            yT = pointArray(iStart).Y
                        ElseIf yIsNaN Then
                            y_EndLast = pointArray(iEnd).Y
                        Else
                            y_EndLast = pointArray(iEnd).Y
                            yT = pointArray(iStart).Y
                        End If

                    End If
                    '' ############################################################################ ''
                    ''   Flags finden
                    '' ############################################################################ ''
                    If yEndLastNaN Then
                        yEndLastNaN = False
                    ElseIf pFlagNaN IsNot Nothing AndAlso (Single.IsNaN(y_EndLast) OrElse (yFlagDetectValue > 0 AndAlso y_EndLast >= yFlagDetectValue) OrElse (yFlagDetectValue < 0 AndAlso y_EndLast <= yFlagDetectValue)) Then

                        '' ############################################################################ ''
                        ''   tets auf NaN
                        '' ############################################################################ ''
                        If Single.IsNaN(y_EndLast) Then
                            ' Consecutive NaN values add a single NaN flag point: one is added
                            ' only when the previously tracked value was not NaN.
                            If Single.IsNaN(y_EndLast) AndAlso Single.IsNaN(yLastValue) Then
                                'nichts tun
                            Else
                                pFlagNaN.Add(New Point(xPixel, nNaN))
                            End If
                            yLastValue = y_EndLast

                        ElseIf yLastValue <> y_EndLast Then
                            ' A flag value repeats in the flag list only when it differs from the
                            ' last tracked value: 1200, 1200, 1300 adds 1200 and 1300.
                            pFlagNaN.Add(New Point(xPixel, y_EndLast))
                            yLastValue = y_EndLast

                        End If
                        ' The column is recorded for every flag value, repeated or not, so
                        ' drawPoints_drawLines can confirm flag points by their column.
                        iFlagList.Add(xPixel)

                        '' ############################################################################ ''
                        ''   Finish
                        '' ############################################################################ ''
                        If iEnd >= iStart Then Exit Do

                        '' ############################################################################ ''
                        ''   iEnd aktualisieren => Next Element
                        '' ############################################################################ ''
                        iEnd += 1
                        yIsNaN = True
                        Continue Do
                    End If
                    '' ############################################################################ ''
                    '' ############################################################################ ''
                    If pFlagNaN IsNot Nothing AndAlso (Single.IsNaN(yT) OrElse (yFlagDetectValue > 0 AndAlso yT >= yFlagDetectValue) OrElse (yFlagDetectValue < 0 AndAlso yT <= yFlagDetectValue)) Then

                        ' Same handling for a flag value at the column's last index.
                        If Single.IsNaN(yT) Then
                            If Single.IsNaN(yT) AndAlso Single.IsNaN(yLastValue) Then
                                'nichts tun
                            Else
                                pFlagNaN.Add(New Point(xPixel, nNaN))
                            End If
                            yLastValue = yT

                        ElseIf yLastValue <> yT Then
                            pFlagNaN.Add(New Point(xPixel, yT))
                            yLastValue = yT
                        End If

                        iFlagList.Add(xPixel)

                        '' ############################################################################ ''
                        ''   iStart aktualisieren => Next Element
                        '' ############################################################################ ''
                        If iStart <= iEnd Then Exit Do
                        iStart -= 1
                        yEndLastNaN = True
                        Continue Do

                    End If
                    '' ############################################################################ ''
                    ''   Kein Flag gefunden. Flags werden belassen.
                    '' ############################################################################ ''
                    'xMin, xMax => Punkten für gleiche X-Pixel werden ermittelt
                    Dim xMin, xMax As Single
                    ' Despite their names xMin and xMax collect the smallest and largest Y value
                    ' of the column; the integer extremes as start values are replaced by any
                    ' ordinary value.
                    xMin = Integer.MaxValue
                    xMax = Integer.MinValue
                    Dim bLastIsNaN As Boolean = False
                    ' bIsNaN follows whether the last tracked value was NaN, so a run of NaN
                    ' inside the column adds one marker.
                    Dim bIsNaN As Boolean = Single.IsNaN(yLastValue)
                    ' Scans the column from first to last index; flag and NaN values go to
                    ' pFlagNaN and iFlagList and are left out of the minimum and maximum.
                    For x = iEnd To iStart
                        If isPointF Then
                            yValue = pointArrayF(x).Y
                        Else
                            yValue = pointArray(x).Y
                        End If
                        bLastIsNaN = Single.IsNaN(yValue)

                        If pFlagNaN IsNot Nothing Then
                            If bLastIsNaN OrElse (yFlagDetectValue > 0 AndAlso yValue >= yFlagDetectValue) OrElse (yFlagDetectValue < 0 AndAlso yValue <= yFlagDetectValue) Then
                                If bLastIsNaN Then
                                    If bLastIsNaN AndAlso bIsNaN Then
                                        'nichts tun
                                    Else
                                        pFlagNaN.Add(New Point(xPixel, nNaN))
                                        yLastValue = yValue
                                        bIsNaN = Single.IsNaN(yLastValue)
                                    End If
                                ElseIf bIsNaN OrElse yLastValue <> yValue Then
                                    pFlagNaN.Add(New Point(xPixel, yValue))
                                    yLastValue = yValue
                                    bIsNaN = False
                                End If

                                iFlagList.Add(xPixel)
                                Continue For
                            End If
                        End If

                        If yValue < xMin Then xMin = yValue
                        If yValue > xMax Then xMax = yValue
                    Next
                    ' Raw values are kept so that equal raw values are converted only once: when
                    ' the minimum equals the first value, its pixel row is reused.
                    Dim yEndRaw As Single = y_EndLast
                    Dim xMinRaw As Single = xMin
                    Dim xMaxRaw As Single = xMax
                    ' From here y_EndLast, xMin, xMax and yT hold pixel rows (or the raw value for
                    ' flag values) rather than chart values.
                    y_EndLast = drawPoints_getPositionY(rect, yRangeCarSys, xPixel, y_EndLast, yFlags, yFlagDetectValue, pFlagNaN, iFlagList, yLastValue, nNaN)
                    If xMin = yEndRaw Then
                        xMin = y_EndLast
                    Else
                        xMin = drawPoints_getPositionY(rect, yRangeCarSys, xPixel, xMin, yFlags, yFlagDetectValue, pFlagNaN, iFlagList, yLastValue, nNaN)
                    End If
                    ' A raw maximum equal to the raw minimum means the column holds one value, so
                    ' the converted minimum is reused.
                    If xMax = xMinRaw Then
                        xMax = xMin
                    Else
                        xMax = drawPoints_getPositionY(rect, yRangeCarSys, xPixel, xMax, yFlags, yFlagDetectValue, pFlagNaN, iFlagList, yLastValue, nNaN)
                    End If
                    ' When the last value is the maximum, its pixel row is reused instead of
                    ' converting again.
                    If yT = xMaxRaw Then
                        yT = xMax
                    Else
                        yT = drawPoints_getPositionY(rect, yRangeCarSys, xPixel, yT, yFlags, yFlagDetectValue, pFlagNaN, iFlagList, yLastValue, nNaN)
                    End If
                    ' Emits up to four points in the order first, minimum, maximum, last, skipping
                    ' each one whose row equals the one added before it: values 5, 2, 9, 9 yield
                    ' rows for 5, 2 and 9.
                    p.Add(New Point(xPixel, y_EndLast))
                    If xMin <> y_EndLast Then p.Add(New Point(xPixel, xMin))
                    If xMax <> xMin Then p.Add(New Point(xPixel, xMax))
                    If yT <> xMax Then p.Add(New Point(xPixel, yT))

                    ' Leaves the Do after a single reduction; only the flag branches above loop
                    ' again.
                    Exit Do
                Loop
                ' The column's flag points follow its regular points in p and are also added to
                ' yFlagList, then the buffer is emptied for the next column.
                If pFlagNaN IsNot Nothing Then
                    For k = 0 To pFlagNaN.Count - 1
                        p.Add(pFlagNaN(k))
                        yFlagList.Add(pFlagNaN(k))
                    Next
                    pFlagNaN.Clear()
                End If
            End If
        Next
        If pFlagNaN IsNot Nothing Then pFlagNaN.Clear()
        pFlagNaN = Nothing

        ' Assigned through ByRef, so the caller's variable now refers to this new array while the
        ' buffer field keeps the old one.
        outputPixelPointArray = p.ToArray

        Return outputPixelPointArray
    End Function

    ''' <summary>
    ''' Maps one Y value. With flag tracking on, NaN returns nNaN and values that InsideFlagRange
    ''' accepts return the raw value, both recording the column in iFlagList; anything else becomes
    ''' a screen row. yLastValue ends up as the raw value for flags but as the pixel row for
    ''' ordinary values.
    ''' </summary>
    Private Function drawPoints_getPositionY(rectY As Rectangle _
                                             , yRangeCarSys As RangeF _
                                             , xValue As Single _
                                             , yValue As Single _
                                             , ByRef yFlags As OsiFlagCollection _
                                             , ByRef yFlagDetectValue As Single _
                                             , ByRef yFlagList As List(Of Point) _
                                             , ByRef iFlagList As List(Of Integer) _
                                             , ByRef yLastValue As Single _
                                             , nNaN As Integer) As Single

        '' ############################################################################ ''
        ''   Wenn Flag-Value über Flag-Grenze, extra aufnehmen
        '' ############################################################################ ''
        If yFlagList IsNot Nothing Then
            ' Consecutive NaN values add only one flag point, at (column, nNaN).
            If Single.IsNaN(yValue) Then
                If Single.IsNaN(yValue) AndAlso Single.IsNaN(yLastValue) Then
                    'nichts tun
                Else
                    yFlagList.Add(New Point(xValue, nNaN))
                End If
                yLastValue = yValue
                iFlagList.Add(xValue)
                Return nNaN
            End If
            ' Here InsideFlagRange decides what is a flag, while the thinning scan uses the
            ' detect-value sign test; repeating the same raw value adds no second flag point.
            If yFlags.InsideFlagRange(yValue) Then
                If yValue <> yLastValue Then yFlagList.Add(New Point(xValue, yValue))
                yLastValue = yValue
                iFlagList.Add(xValue)
                Return yValue
            End If
        End If

        '' ############################################################################ ''
        ''   Oder wenn Flag-Value unter Flag-Grenze, gib normalen y-Wert aus
        '' ############################################################################ ''
        yLastValue = GetPositionY(rectY, yRangeCarSys, yValue)
        ' Ordinary values return their screen row through GetPositionY and store it as the last
        ' value.
        Return yLastValue

    End Function

    ''' <summary>
    ''' First pass of thinning: one entry per pixel column from xS to xE holding the first and last
    ''' point index that falls into it, or (-1,-1) for a column without points. The last point of
    ''' each filled column is marked with Y = -1 in outputPixelPointArray.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray_dimPoints_xScann(ByRef outputPixelPointArray() As Point _
                                                   , ByRef pointArrayF() As OsiPointF _
                                                   , ByRef pointArray() As Point _
                                                   , isPointF As Boolean _
                                                   , pointArrayLength As Integer _
                                                   , rect As Rectangle _
                                                   , xRangeCarSys As RangeF _
                                                   , yRangeCarSys As RangeF _
                                                   , ByRef yFlags As OsiFlagCollection _
                                                   , ByRef yFlagDetectValue As Single _
                                                   , ByRef yFlagList As List(Of Point) _
                                                   , ByRef yLastValue As Single _
                                                   , xS As Integer _
                                                   , xE As Integer _
                                                   , xD As Integer) As Point()
        ' Column xi is stored at index xi - xS, so xS and xE from xAxisData fix the array length.
        Dim iArray As Point() = Nothing : ReDim iArray(xD - 1)
        ' First point index of the next column: after a column ending at index 41 it becomes 42,
        ' which also makes every search start right after the previous column.
        Dim xLast As Integer = 0
        Dim xLastLabel As New Point(-1, -1)

        ' Columns are visited left to right, relying on points sorted by X.
        For xi As Integer = xS To xE
            Dim i As Point = drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi, xLast, pointArrayLength - 1, pointArrayF, pointArray, isPointF, outputPixelPointArray, rect, xRangeCarSys, xLastLabel)
            ' A found column stores (first index, last index); an empty column stores (-1,-1).
            If i <> xLastLabel Then
                iArray(xi - xS) = New Point(xLast, i.Y)
                xLast = i.Y + 1
                Dim iX As Integer = iArray(xi - xS).X
                Dim iY As Integer = iArray(xi - xS).Y
                ' The entries visited by this loop get their pixel column in X and the mark Y = -1
                ' unless already marked, the same convention FindiRangeX uses for converted
                ' entries.
                If iY > 0 Then
                    For k As Integer = iX To iY Step iY
                        If outputPixelPointArray(k).Y <> xLastLabel.Y Then
                            If isPointF Then
                                outputPixelPointArray(k).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(k).X))
                            Else
                                outputPixelPointArray(k).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(k).X))
                            End If
                            outputPixelPointArray(k).Y = -1
                        End If
                    Next
                End If
            Else
                iArray(xi - xS) = xLastLabel
            End If
        Next
        Return iArray
    End Function

    ''' <summary>
    ''' Searches the indices from iS to iE for the points in pixel column xi, assuming columns never
    ''' decrease with the index. It probes from iE towards iS by halving the distance, converting
    ''' each probed entry once (X = column, Y = -1 as mark). A probe in xi leads to a recursive
    ''' search towards the previously probed index; a probe left of xi, or reaching iS, returns
    ''' iEmpty.
    ''' </summary>
    Private Function drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi As Integer _
                                                                                  , [iS] As Integer _
                                                                                  , iE As Integer _
                                                                                  , ByRef pointArrayF() As OsiPointF _
                                                                                  , ByRef pointArray() As Point _
                                                                                  , isPointF As Boolean _
                                                                                  , ByRef pixelPointArray() As Point _
                                                                                  , rect As Rectangle _
                                                                                  , xRangeCarSys As RangeF _
                                                                                   , iEmpty As Point) As Point

        Dim delta As Integer
        Dim oldiE As Integer = iE
        ' oldiS starts equal to iE, so a match on the very first probe returns (iE, iE) at once.
        Dim oldiS As Integer = oldiE
        Dim i As Point
        Do
            ' The first visit stores the pixel column and the mark; later visits read X directly,
            ' which is why the buffer is zeroed before each DrawPoints call.
            If pixelPointArray(iE).Y <> -1 Then
                If isPointF Then
                    pixelPointArray(iE).X = GetPositionX(rect, xRangeCarSys, pointArrayF(iE).X)
                Else
                    pixelPointArray(iE).X = GetPositionX(rect, xRangeCarSys, pointArray(iE).X)
                End If
                pixelPointArray(iE).Y = -1
            End If
            ' When the match follows a probe more than one index to the right, the recursion
            ' searches between them and the result pairs the original iS with the last index it
            ' found; an adjacent or first probe returns (iE, iE).
            If pixelPointArray(iE).X = xi Then
                If oldiS - iE > 1 Then
                    i = drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi, iE, oldiS, pointArrayF, pointArray, isPointF, pixelPointArray, rect, xRangeCarSys, iEmpty)
                    If i = iEmpty Then Return i
                    Return New Point([iS], i.Y)
                End If
                Return New Point(iE, iE)
            ElseIf pixelPointArray(iE).X < xi Then
                Return iEmpty
            ElseIf iE <= [iS] Then
                Return iEmpty
            End If
            oldiS = iE
            ' delta 1 steps straight to iS; otherwise the probe moves to iS + delta / 2, rounded
            ' on assignment: iS 10, iE 15 gives 12.5, stored as 12.
            delta = (iE - [iS])
            If delta = 1 Then
                iE = [iS] + 0
            Else
                iE = [iS] + delta / 2
            End If
        Loop
    End Function
#End Region

#End Region

#Region "Draw Point"

    ''' <summary>
    ''' Uses Color.Transparent as background, so no box is filled behind the text.
    ''' </summary>
    Public Function DrawPoint(g As Graphics _
                                , pen As Pen _
                                , bounds As Rectangle _
                                , xRangeCarSys As RangeF _
                                , yRangeCarSys As RangeF _
                                , xF As Double _
                                , yF As Double _
                                , text As String _
                                , font As Font) As Point


        Return DrawPoint(g, pen, bounds, xRangeCarSys, yRangeCarSys, xF, yF, text, font, Color.Transparent)

    End Function

    Public Function DrawPoint(g As Graphics _
                                , pen As Pen _
                                , bounds As Rectangle _
                                , xRangeCarSys As RangeF _
                                , yRangeCarSys As RangeF _
                                , xF As Double _
                                , yF As Double _
                                , text As String _
                                , font As Font _
                                , backGroundColor As Color) As Point

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return Nothing

        If bounds.Width < 1 Then Return Nothing
        If bounds.Height < 1 Then Return Nothing

        Dim rect As Rectangle
        Dim xScreen As Integer = GetPositionX(bounds, xRangeCarSys, xF)
        ' Returns Point.Empty when the mapped column is OutOfRange or negative; the Double result
        ' of GetPositionX is rounded into the Integer before the test.
        If xScreen = OutOfRange Then Return Nothing
        If xScreen < 0 Then Return Nothing

        Dim yScreen As Integer = GetPositionY(bounds, yRangeCarSys, yF)
        If yScreen = OutOfRange Then Return Nothing
        If yScreen < 0 Then Return Nothing

        Dim c As Color = pen.Color
        If c = Color.Transparent OrElse c = Color.Empty Then Return Nothing

        ' A 4×4 marker centred on the pixel: (50,60) gives the box from (48,58) to (52,62).
        rect = New Rectangle(xScreen - 2, yScreen - 2, 4, 4)

        '' ############################################################################ ''
        ''       Draw Point
        '' ############################################################################ ''

        Select Case pen.DashCap

            ' The pen's DashCap chooses the marker: Round draws a circle and any value other than
            ' Round or Triangle a square.
            Case DashCap.Round
                g.DrawEllipse(pen, rect)

            Case DashCap.Triangle
                ' Triangle draws the bottom edge and a slanted side from the lower right to the
                ' top centre, at rect.Width / 2 + rect.Left, which is 50 for the box at (48,58).
                g.DrawLines(pen, {New Point(rect.Left, rect.Bottom), New Point(rect.Right, rect.Bottom), New Point(rect.Width / 2 + rect.Left, rect.Top)})

            Case Else
                g.DrawRectangle(pen, rect)

        End Select

        ' Without text, the pixel position is returned right after the marker.
        If String.IsNullOrEmpty(text) Then Return New Point(xScreen, yScreen)

        Dim nRectDeltaH As Integer = 10
        Dim stringSize As Size = TextRenderer.MeasureText(text, font)
        ' The label box starts at the point and extends right and down by the text size plus 10:
        ' text 40×13 at (50,60) gives (50,60,50,23).
        Dim textRectR As Rectangle = New Rectangle(xScreen, yScreen, stringSize.Width + nRectDeltaH, stringSize.Height + nRectDeltaH)
        ' Shifted horizontally to stay inside bounds: a box past bounds.Right is moved left until
        ' its right edge meets it.
        If textRectR.Left < bounds.Left Then
            textRectR.X = bounds.Left
        ElseIf textRectR.Right > bounds.Right Then
            textRectR.X = bounds.Right - textRectR.Width
        End If
        ' Vertically, a box at or above bounds.Top snaps to Top; one past bounds.Bottom is moved
        ' up by the text height only, so with Bottom 100 and text height 13 it starts at 87, ends
        ' at 110, and Intersect trims it to 13 pixels.
        If textRectR.Top <= bounds.Top Then
            textRectR.Y = bounds.Top
        ElseIf textRectR.Bottom > bounds.Bottom Then
            textRectR.Y = bounds.Bottom - stringSize.Height
        End If
        textRectR.Intersect(bounds)

        ' Background is filled only for colors other than Color.Transparent and Color.Empty.
        Select Case backGroundColor
            Case Color.Transparent
                ''Do nothing

            Case Color.Empty
                ''Do nothing

            Case Else
                Using _backBrush As New SolidBrush(backGroundColor)
                    g.FillRectangle(_backBrush, textRectR)
                End Using

        End Select

        ' Text is drawn in the pen color, centred both ways in the box; brush and format are
        ' created per call and disposed.
        Using textBrush As New SolidBrush(pen.Color)
            Using sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                g.DrawString(text, font, textBrush, textRectR, sf)

            End Using

        End Using

        Return New Point(xScreen, yScreen)

    End Function

#End Region

#Region "Draw Line"

    ''' <summary>
    ''' Draws the Line.
    ''' The off-screen graphics context will be updated in this process.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="pen">The Pen. This Pen's .Color must not be transparent.</param>
    ''' <param name="rect">The RangeRectangle.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="x1">The X1 value in CarSystem enabled.</param>
    ''' <param name="y1">The Y1 value in CarSystem enabled.</param>
    ''' <param name="x2">The X2 value in CarSystem enabled.</param>
    ''' <param name="y2">The Y2 value in CarSystem enabled.</param>
    Public Overridable Function DrawLine(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Point()

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return {New Point, New Point}

        ' Invalid input returns two (0,0) points instead of the drawn ends.
        If rect.Width < 1 Then Return {New Point, New Point}
        If rect.Height < 1 Then Return {New Point, New Point}

        ' The pen is read without a Nothing check, so a pen is required.
        Dim c As Color = pen.Color
        If c = Color.Transparent OrElse c = Color.Empty Then Return {New Point, New Point}

        Dim x1Point As Integer = 0
        Dim x2Point As Integer = 0
        Dim y1Point As Integer = 0
        Dim y2Point As Integer = 0

        x1Point = GetPositionX(rect, xRangeCarSys, x1)
        x2Point = GetPositionX(rect, xRangeCarSys, x2)
        y1Point = GetPositionY(rect, yRangeCarSys, y1)
        y2Point = GetPositionY(rect, yRangeCarSys, y2)

        ' Nothing is drawn only when both X pixels or both Y pixels are negative; a line with one
        ' end inside is drawn and GDI+ shows only the part within the drawing area.
        If x1Point < 0 AndAlso x2Point < 0 Then
            Return {New Point, New Point}
        ElseIf y1Point < 0 AndAlso y2Point < 0 Then
            Return {New Point, New Point}
        End If

        g.DrawLine(pen, x1Point, y1Point, x2Point, y2Point)

        ' The pixel ends are returned so callers can reuse them.
        Return {New Point(x1Point, y1Point), New Point(x2Point, y2Point)}

    End Function

#End Region

#Region "DrawRectangle, DrawZone, FillRectangle, DrawLogo, DrawImage"
    ''' <summary>
    ''' Zeichnet das Logo
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="rect"></param>
    ''' <param name="logo"></param>
    ''' <param name="align"></param>
    Public Overridable Function DrawLogo(g As Graphics, rect As Rectangle, logo As Bitmap _
                                    , align As Drawing.ContentAlignment) As Rectangle

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If BitmapEx.IsEmptyOrNull(logo) Then Return Rectangle.Empty

        '' ############################################################################ ''
        ''   yLoc
        '' ############################################################################ ''
        Dim xLoc, yLoc As Integer
        ' Only logo is checked here, so g must not be Nothing. For Middle, the top edge is Top +
        ' (Height - logo height) / 2: rect height 300 with a logo 60 high gives Top + 120.
        Select Case align
            Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                yLoc = rect.Top

            Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                yLoc = rect.Top + (rect.Height - logo.Height) / 2

            Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                yLoc = rect.Bottom - logo.Height

        End Select

        Select Case align
            '' ############################################################################ ''
            ''   rect.Left - xLeft
            '' ############################################################################ ''
            Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                xLoc = rect.Left

                '' ############################################################################ ''
                ''   rect.Left - xMittig
                '' ############################################################################ ''
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                ' For Center, the left edge is Left + (Width - logo width) / 2: width 400 with a
                ' logo 100 wide gives Left + 150.
                xLoc = rect.Left + (rect.Width - logo.Width) / 2

                '' ############################################################################ ''
                ''   rect.Right - xRight
                '' ############################################################################ ''
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                ' Right alignment puts the logo's right edge on rect.Right: rect.Right 500 and
                ' logo width 80 give 420.
                xLoc = rect.Right - logo.Width

        End Select

        ' Intersect clips the logo box to rect; DrawImage into a box smaller than the logo scales
        ' the logo to fit.
        Dim rectL As New Rectangle(xLoc, yLoc, logo.Width, logo.Height)
        rectL.Intersect(rect)
        ' When only the height was cut, the box also loses as many pixels of width and moves right
        ' by that amount: a 100×60 logo clipped to 100×40 is drawn into an 80×40 box shifted 20
        ' pixels right.
        If rectL.Size <> logo.Size Then
            If logo.Width <= rectL.Width AndAlso logo.Height > rectL.Height Then
                Dim delat As Integer = (logo.Height - rectL.Height)
                rectL.Size -= New Size(delat, 0)
                rectL.Location += New Point(delat, 0)
            End If
        End If

        '' ############################################################################ ''
        ''   Im Bedarfsfall horizontal und vertik. anpassen
        '' ############################################################################ ''
        g.DrawImage(logo, rectL)
        ' Returns the box actually used, or Rectangle.Empty when the logo is empty or Nothing.
        Return rectL

    End Function

    ''' <summary>
    ''' Draws the Image.
    ''' The off-screen graphics context will be updated in this process.
    ''' </summary>
    ''' <param name="g">The Graphics Context.</param>
    ''' <param name="rect">The RangeRectangle.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="xRange">The X-RangeF of the image.</param>
    ''' <param name="yRange">The Y-RangeF of the image.</param>
    ''' <param name="image">The Image to draw.</param>
    Public Overridable Function DrawImage(g As Graphics _
                                          , rect As Rectangle _
                                          , xRangeCarSys As RangeF _
                                          , yRangeCarSys As RangeF _
                                          , xRange As RangeF _
                                          , yRange As RangeF _
                                          , image As Bitmap) As Rectangle

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return Nothing
        If image Is Nothing Then Return Nothing

        ' The image is stretched into the pixel rectangle of its own X and Y ranges.
        Dim iRect As Rectangle = RangeToPixelRectangle(rect, xRangeCarSys, yRangeCarSys, xRange, yRange)
        ' Nothing for a Rectangle is Rectangle.Empty, which RangeToPixelRectangle returns for an
        ' empty target or a zero-width chart range.
        If iRect = Nothing Then Return Nothing

        If yRangeCarSys.Diff < 0 Then
        End If

        g.DrawImage(image, iRect)

        Return iRect

    End Function

    Public Overridable Function DrawRectangle(g As Graphics _
                                    , pen As Pen _
                                    , rect As Rectangle _
                                    , xRangeCarSys As RangeF _
                                    , yRangeCarSys As RangeF _
                                    , xRange As RangeF _
                                    , yRange As RangeF) As Rectangle

        ' Outline only: filled is False, the pen is used, brush and gradient arguments are
        ' Nothing.
        Return DrawZone(g, pen, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, False, Nothing, Nothing, Nothing, Nothing)

    End Function

    Public Overridable Function FillRectangle(g As Graphics _
                                    , brush As Brush _
                                    , rect As Rectangle _
                                    , xRangeCarSys As RangeF _
                                    , yRangeCarSys As RangeF _
                                    , xRange As RangeF _
                                    , yRange As RangeF) As Rectangle

        ' Filled with the given brush; pen and gradient arguments are Nothing.
        Return DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Nothing, Nothing)

    End Function


    ''' <summary>
    ''' Draws a filled zone.
    ''' </summary>
    ''' <param name="g">The Graphic Context.</param>
    ''' <param name="rect">The DockPanel Play Ground.</param>
    ''' <param name="xRangeCarSys">The X-RangeF.</param>
    ''' <param name="yRangeCarSys">The Y-RangeF.</param>
    ''' <param name="rectCarSys">The zone in CarSystem values.</param>
    Public Overridable Function FillRectangle(g As Graphics _
                                    , brush As Brush _
                                    , rect As Rectangle _
                                    , xRangeCarSys As RangeF _
                                    , yRangeCarSys As RangeF _
                                    , rectCarSys As Rectangle) As Rectangle

        ' Here the Rectangle holds chart values: Left to Right becomes the X range and Top to
        ' Bottom the Y range, so Rectangle(10, 20, 30, 40) covers X 10..40 and Y 20..60.
        Return DrawZone(g _
                        , Nothing _
                        , brush _
                        , rect _
                        , xRangeCarSys _
                        , yRangeCarSys _
                        , New RangeF(rectCarSys.Left, rectCarSys.Right) _
                        , New RangeF(rectCarSys.Top, rectCarSys.Bottom) _
                        , True _
                        , Nothing _
                        , Nothing _
                        , Nothing _
                        , Nothing)


    End Function

    Public Overridable Function DrawZone(g As Graphics _
                                  , brush As Brush _
                                  , rect As Rectangle _
                                  , xRangeCarSys As RangeF _
                                  , yRangeCarSys As RangeF _
                                  , xRange As Range _
                                  , yRange As Range) As Rectangle

        ' Range arguments go through the private Range overload, which converts them with RoundF
        ' before the RangeF core runs.
        Return DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Nothing, Nothing)

    End Function

    Public Overridable Function DrawZone(g As Graphics _
                                      , startColor As Color _
                                      , endColor As Color _
                                      , linearGradientMode As Drawing2D.LinearGradientMode _
                                      , rect As Rectangle _
                                      , xRangeCarSys As RangeF _
                                      , yRangeCarSys As RangeF _
                                      , xRange As Range _
                                      , yRange As Range) As Rectangle


        Return DrawZone(g, Nothing, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, startColor, endColor, linearGradientMode, True)

    End Function

    Private Function DrawZone(g As Graphics _
                                , pen As Pen _
                                , brush As Brush _
                                , rect As Rectangle _
                                , xRangeCarSys As RangeF _
                                , yRangeCarSys As RangeF _
                                , xRange As Range _
                                , yRange As Range _
                                , filled As Boolean _
                                , startColor As Color _
                                , endColor As Color _
                                , linearGradientMode As Drawing2D.LinearGradientMode _
                                , isGradient As Boolean) As Rectangle

        ' Converts both Range arguments with their RoundF and forwards to the RangeF core with the
        ' same flags.
        Return DrawZone(g, pen, brush, rect, xRangeCarSys, yRangeCarSys, xRange.RoundF, yRange.RoundF, filled, startColor, endColor, linearGradientMode, isGradient)


    End Function

    Public Overridable Function DrawZone(g As Graphics _
                                  , brush As Brush _
                                  , rect As Rectangle _
                                  , xRangeCarSys As RangeF _
                                  , yRangeCarSys As RangeF _
                                  , xRange As RangeF _
                                  , yRange As RangeF) As Rectangle

        Return DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Nothing, Nothing)

    End Function

    Public Overridable Function DrawZone(g As Graphics _
                                      , startColor As Color _
                                      , endColor As Color _
                                      , linearGradientMode As Drawing2D.LinearGradientMode _
                                      , rect As Rectangle _
                                      , xRangeCarSys As RangeF _
                                      , yRangeCarSys As RangeF _
                                      , xRange As RangeF _
                                      , yRange As RangeF) As Rectangle


        Return DrawZone(g, Nothing, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, startColor, endColor, linearGradientMode, True)

    End Function

    Private Function DrawZone(g As Graphics _
                              , pen As Pen _
                              , brush As Brush _
                              , rect As Rectangle _
                              , xRangeCarSys As RangeF _
                              , yRangeCarSys As RangeF _
                              , xRange As RangeF _
                              , yRange As RangeF _
                              , filled As Boolean _
                              , startColor As Color _
                              , endColor As Color _
                              , linearGradientMode As Drawing2D.LinearGradientMode _
                              , isGradient As Boolean) As Rectangle


        If g Is Nothing Then Return Nothing

        '' ############################################################################
        '' ############################################################################
        Dim iRect As Rectangle = RangeToPixelRectangle(rect _
                                                       , xRangeCarSys _
                                                       , yRangeCarSys _
                                                       , xRange _
                                                       , yRange)
        ' Rectangle.Empty from the conversion means invalid input, so nothing is drawn.
        If iRect = EmptyRectangle Then Return iRect '' ist der Rectangle leer, wird NICHTS gezeichnet.
        '' ############################################################################
        '' ############################################################################
        If iRect.Width = 0 Then Return iRect
        ' A zone that collapses to zero pixels in either direction is returned without drawing,
        ' which also keeps the LinearGradientBrush below from getting a zero-size rectangle.
        If iRect.Height = 0 Then Return iRect

        '' #############################################################
        ''   Draw
        '' #############################################################
        If isGradient Then
            '' ############################################################################
            '' ############################################################################
            Using zonenBrush As LinearGradientBrush = New LinearGradientBrush(iRect, startColor, endColor, linearGradientMode)
                ' The gradient spans exactly the zone, so startColor sits at the edge where
                ' linearGradientMode begins.
                g.FillRectangle(zonenBrush, iRect)
            End Using

            Return iRect
        End If

        '' ############################################################################
        '' ############################################################################
        If filled Then
            ' filled uses the brush, otherwise the pen; each public wrapper passes the one its
            ' flag needs.
            g.FillRectangle(brush, iRect)
        Else
            g.DrawRectangle(pen, iRect)
        End If

        Return iRect

    End Function

#End Region

#Region "RangeToPixelRectangle"

    Public Function RangeToPixelRectangle(rect As Rectangle _
                                       , xRangeCarSys As RangeF _
                                       , yRangeCarSys As RangeF _
                                       , xRange As RangeF _
                                       , yRange As RangeF) As Rectangle


        '' ############################################################################ ''
        ''   RangeToPixelRectangle : PARAM-CHECK
        '' ############################################################################ ''
        If rect.Width < 1 Then Return Nothing
        If rect.Height < 1 Then Return Nothing

        ' A chart range of zero width gives nothing to map against, so Rectangle.Empty is
        ' returned.
        If xRangeCarSys.Diff = 0 Then Return Nothing
        If yRangeCarSys.Diff = 0 Then Return Nothing


        '' ############################################################################ ''
        ''   DIF < 0 ?
        '' ############################################################################ ''
        If xRange.Diff < 0 Then xRange.Reverse()
        ' Like the X zone range above, a descending Y zone range is reversed so Min is its lower
        ' value.
        If yRange.Diff < 0 Then yRange.Reverse()

        '' ############################################################################ ''
        '' ############################################################################ ''
        Dim iRect As Rectangle
        Dim xLeft As Integer = 0
        Dim xRight As Integer = 0
        Dim yLow As Integer = 0
        Dim yHigh As Integer = 0

        xLeft = GetPositionX(rect, xRangeCarSys, xRange.Min)
        xRight = GetPositionX(rect, xRangeCarSys, xRange.Max)
        ' On a descending chart X range the mapped ends are swapped so xLeft is still the left
        ' pixel.
        If xRangeCarSys.Diff < 0 Then
            Dim xT As Integer
            xT = xRight
            xRight = xLeft
            xLeft = xT
        End If

        yLow = GetPositionY(rect, yRangeCarSys, yRange.Min)
        yHigh = GetPositionY(rect, yRangeCarSys, yRange.Max)
        ' Same swap for a descending chart Y range, keeping yHigh as the upper pixel row.
        If yRangeCarSys.Diff < 0 Then
            Dim yT As Integer
            yT = yHigh
            yHigh = yLow
            yLow = yT
        End If

        ' Top is yHigh, the row of the Y zone Max, since the Y range pairs with (Bottom, Top); Abs
        ' keeps width and height non-negative.
        iRect = New Rectangle(xLeft, yHigh, Math.Abs(xRight - xLeft), Math.Abs(yLow - yHigh)) '' weil iH und iW vorzeichenbehaftet sind-
        Return iRect

    End Function

#End Region

#Region "Scaling und Skaleneinteilung, nur dekorativ"

#Region "Koordinaten Berechnung"

    ''' <summary>
    ''' Returns the Mouse Pointer Position.
    ''' </summary>
    ''' <param name="carSysContainerControl">The Track Mouse Pointer Position Control.</param>
    ''' <returns>The Mouse Pointer Position relative to the control.</returns>
    Public Overridable Function GetMousePoint(carSysContainerControl As System.Windows.Forms.Control) As Point
        ' Control.MousePosition is in screen coordinates; PointToClient turns it into coordinates
        ' of the given control.
        Return carSysContainerControl.PointToClient(Control.MousePosition)
    End Function

#End Region


#Region "Draw Scales"
#Region "GetGrid"
    Public Overridable Function GetGrids(axis As Axis _
                                         , rangeCarSys As RangeF _
                                         , containerWidth As Integer _
                                         , textWidth As Integer _
                                         , gridAuto As Boolean _
                                         , gridCount As Integer _
                                         , gridUserStep As Double _
                                         , isDateAxis As Boolean _
                                         , startDate As Date _
                                         , ByRef outGridShift As Double) As Double()

        '' #############################################################################################################################################################
        ''       InsideParam-Check & Map
        '' #############################################################################################################################################################
        outGridShift = 0
        If gridUserStep > 0 Then
            '' ok => User define Grid
        End If

        ' Without a label width no grid can be sized, so an empty array is returned.
        If textWidth <= 0 Then Return New Double() {}

        '' #############################################################################################################################################################
        ''       If containerWidth <= textWidth => Keine Grids
        '' #############################################################################################################################################################
        If containerWidth <= textWidth Then Return New Double() {rangeCarSys.Min, rangeCarSys.Max}

        '' #############################################################################################################################################################
        ''       Diff < 0 => Wegen FOR neu ordnen
        '' #############################################################################################################################################################
        Dim diffNegativ As Boolean = rangeCarSys.Diff < 0
        ' The loops count upward, so a descending range is reversed here and the finished list is
        ' reversed back at the end.
        If diffNegativ Then rangeCarSys.Reverse()

        '' #############################################################################################################################################################
        ''       Achtung: Grid kann auch gleich Null sein!
        ''       Der Grid ist immer positiv
        '' #############################################################################################################################################################
        Dim grid As Double
        If gridUserStep > 0 Then
            '' ok => User define Grid
            grid = gridUserStep
        Else
            ' GetGrid stores its chosen Grid in _grid for GetTicks; a user step bypasses it and
            ' leaves _grid unchanged.
            grid = GetGrid(axis, rangeCarSys, containerWidth, textWidth, gridAuto, gridCount, isDateAxis)
        End If

        '' #############################################################################################################################################################
        ''       Die Loops => Grid als Original behandeln: Sicherheitsgründe
        '' #############################################################################################################################################################
        Dim grids As New List(Of Double)
        If gridCount > 0 Then
            '' ########################################################################################################################################################
            '' ########################################################################################################################################################
            If grid > 0 Then
                Dim t As Long
                ' t is a Long, so the bounds and the Step are rounded to whole numbers, and a
                ' step under 1 is taken as 1. The step
                ' grows by 1 until no more than gridCount values fit. For range 0 to 100 and
                ' gridCount 5, GetGrid gives 20, which yields 0, 20, ..., 100, six values. A step
                ' of 21 yields 0, 21, 42, 63, 84, five values, and is kept. A grid of 0 or less
                ' skips the loop and leaves the list empty.
                Do
                    For t = rangeCarSys.Min To rangeCarSys.Max Step Math.Max(grid, 1)
                        grids.Add(t)
                    Next t
                    If grids.Count > gridCount Then
                        grids.Clear()
                        grid += 1
                    Else
                        Exit Do
                    End If
                Loop

            End If

        Else
            Dim rSt As Double = 0
            Dim gridCopy As RangeF = rangeCarSys
            ' Date axes with a start date align to calendar boundaries: the range minimum is
            ' turned into a date and the fields below the step size are removed.
            If isDateAxis AndAlso startDate.Ticks > 0 Then
                Dim minO As Date = startDate
                minO = minO.AddMilliseconds(rangeCarSys.Min)

                Dim iLive As Date = minO
                ' Each step larger than a unit clears that unit: a 5-minute step (300000 ms)
                ' exceeds msProMS, msProSS and msProMM, so a minimum at 10:17:42.250 aligns to
                ' 10:00:00.000. Steps above one day also subtract the day of the month.
                If grid > msProMS Then iLive = iLive.AddMilliseconds(-minO.Millisecond)
                If grid > msProSS Then iLive = iLive.AddSeconds(-minO.Second)
                If grid > msProMM Then iLive = iLive.AddMinutes(-minO.Minute)
                If grid > msProHH Then iLive = iLive.AddHours(-minO.Hour)
                If grid > msProDD Then iLive = iLive.AddDays(-minO.Day)
                ' rSt is the distance in milliseconds from the aligned date to the range minimum:
                ' 17 min 42.25 s gives 1,062,250.
                rSt = (minO - iLive).TotalMilliseconds

                gridCopy.Min -= rSt

            Else
                ' Number axes align to multiples of the step: Min 13 with step 5 gives rSt 3 and a
                ' start at 10; for Min -13, Mod keeps the sign, gives -3, and the start is -10.
                rSt = rangeCarSys.Min Mod grid
                gridCopy.Min -= rSt

            End If
            ' The shift is handed back so callers know how far the first grid value lies before
            ' the range minimum.
            outGridShift = rSt
            Dim nx As Double
            ' Only values the range Contains are kept, and date axes also drop negative values;
            ' range 13..40 with step 5 keeps 15, 20 and on up to 40.
            For nx = gridCopy.Min To gridCopy.Max Step grid
                If isDateAxis AndAlso nx < 0 Then Continue For
                If rangeCarSys.Contains(nx) Then grids.Add(nx)
            Next nx

        End If

        '' #############################################################################################################################################################
        ''       Keine Grids gefunden => zwei Grids außerhalb des Bereichs hinzufügen.
        '' #############################################################################################################################################################
        If grids.Count = 0 Then
            ' With no value inside, one value a step below Min and one a step above Max give the
            ' code below two anchors.
            grids.Add(rangeCarSys.Min - grid)
            grids.Add(rangeCarSys.Max + grid)
        ElseIf grids.Count = 1 Then
        ElseIf grids.Count >= 2 Then
        End If

        '' #############################################################################################################################################################
        ''       Die zwei virtuelle Grids liegen potentiel außerhalb des 'rangeCarSys' und werden deswegen belassen, weil drawGrid() keine Gride ausgibt die außerhalb der rangeCarSys liegen.
        '' ############################################################################################################################################################
        grids.Insert(0, grids(0) - grid)
        ' Continuing the example, 15..40 becomes 10, 15, ..., 40, 45.
        grids.Add(grids(grids.Count - 1) + grid)


        '' #############################################################################################################################################################
        ''       Nachbehandlung: Invert, item hernehmen, von Dif<0
        '' #############################################################################################################################################################
        If diffNegativ Then grids.Reverse()

        ' Values are in chart units and in the range's original direction.
        Return grids.ToArray

    End Function

#Region "ctrGridArrayDate"

    ''' <summary>
    ''' Builds the combined date step table once, before any GetGrid call for a date axis can use
    ''' it.
    ''' </summary>
    Public Sub New()
        ctrGridArrayDate()
    End Sub

    ''' <summary>
    ''' Fasst die Datums-Grid-Arrays zu _gridArray_date zusammen.
    ''' Der letzte Eintrag der Arrays ms, ss, mm und hh wird dabei entfernt.
    ''' </summary>
    Private Sub ctrGridArrayDate()
        Dim gList As List(Of Grid) = New List(Of Grid)

        gList.AddRange(_gridArray_date__ms)
        ' The removed last entries equal the first entry of the next table (1000 ms is one second,
        ' 60 s one minute, 60 min one hour, 24 h one day), so the combined table has no duplicate
        ' steps.
        gList.RemoveAt(gList.Count - 1)

        gList.AddRange(_gridArray_date__ss)
        gList.RemoveAt(gList.Count - 1)

        gList.AddRange(_gridArray_date__mm)
        gList.RemoveAt(gList.Count - 1)

        gList.AddRange(_gridArray_date__hh)
        gList.RemoveAt(gList.Count - 1)

        gList.AddRange(_gridArray_date__dd)

        gList.AddRange(_gridArray_date__wk)

        gList.AddRange(_gridArray_date__mt)

        gList.AddRange(_gridArray_date__yy)

        ' Day, week, month and year tables are appended whole.
        _gridArray_date = gList.ToArray

    End Sub

#End Region

#End Region

#Region "DrawHelpGrids()"
    Public Function DrawHelpGrids(axis As Axis _
                                  , g As Graphics _
                                  , carSystemBounds As Rectangle _
                                  , pen As Pen _
                                  , grid As Grid _
                                  , xRangeCarSys As RangeF _
                                  , yRangeCarSys As RangeF) As Rectangle()

        '' ############################################################################ ''
        ''   Param-Check
        '' ############################################################################ ''
        If g Is Nothing Then Return New Rectangle() {}
        If carSystemBounds.Width < 1 Then Return New Rectangle() {}
        If carSystemBounds.Height < 1 Then Return New Rectangle() {}

        '' ############################################################################ ''
        ''   Horizontale Hilfslinien über die ganze Breite
        '' ############################################################################ ''
        Dim helpGrids As New List(Of Integer)
        Dim yCarSys, yScreen As Integer
        For Each yCarSys In helpGrids
            yScreen = GetPositionY(carSystemBounds, yRangeCarSys, yCarSys)
            If Not New RangeF(carSystemBounds.Top, carSystemBounds.Bottom).Contains(yScreen) Then Continue For
            DrawLine(g, pen, carSystemBounds, xRangeCarSys, yRangeCarSys, xRangeCarSys.Min, yCarSys, xRangeCarSys.Max, yCarSys)
        Next yCarSys

        ' Returns an empty array in every case.
        Return New Rectangle() {}

    End Function
#End Region

#Region "DrawTicks() und GetTicks()"
    Public Overridable Function GetTicks(axis As Axis _
                                        , carSystemBounds As Rectangle _
                                        , xRangeCarSys As RangeF _
                                        , yRangeCarSys As RangeF _
                                        , ticksOption As ScalingTickOption _
                                        , gridArray As Double()) As Rectangle()

        Dim ticks As New List(Of Rectangle)

        '' ############################################################################ ''
        ''   Param-Check POINT 
        '' ############################################################################ ''
        Dim tickLength As Integer
        Dim tickRang As RangeF

        ' Only the three LinksUndRechts options produce ticks; any other option returns an empty
        ' array.
        Select Case ticksOption
            Case ScalingTickOption.LinksUndRechtsOben _
       , ScalingTickOption.LinksUndRechtsUnten _
       , ScalingTickOption.LinksUndRechtsBeide
                '' => OK
            Case Else
                Return ticks.ToArray
        End Select

        '' ############################################################################ ''
        ''   Param-Check RECTANGALE  Return Nothing
        '' ############################################################################ ''
        If carSystemBounds.Width < 1 OrElse carSystemBounds.Height < 1 Then Return ticks.ToArray

        '' #############################################################################################################################################################
        ''       Achsen.Gleiche TickLength
        '' #############################################################################################################################################################
        tickLength = IIf(axis = Axis.YAchse, carSystemBounds.Width, carSystemBounds.Height) / 8
        ' The base tick length is an eighth of the width for a Y axis or of the height for an X
        ' axis: 400 pixels give 50. From it come 50 / 2.5 - 1 = 19, used for minor ticks, and 50 /
        ' 1.5, stored as 33, used for the middle tick.
        Dim cMainGrid As Integer = tickLength / 2.5 - 1
        Dim cHilpGrid As Integer = tickLength / 1.5

        '' #############################################################################################################################################################
        ''       Grid Diff holen
        '' #############################################################################################################################################################
        Dim gridDif As Double = GetGridDiff(gridArray)
        ' GetGridDiff returns -1 for fewer than two grid values, which leaves nothing to tick.
        If gridDif = -1 Then Return ticks.ToArray


        Select Case axis
            Case Axis.XAchse
                tickRang = New RangeF(carSystemBounds.Left, carSystemBounds.Right)
            Case Axis.YAchse
                tickRang = New RangeF(carSystemBounds.Top, carSystemBounds.Bottom)
        End Select

        Dim isDifSaveReversed As Boolean = False
        ' On a descending range the range and the grid array are reversed; Array.Reverse works in
        ' place, so the caller's grid array stays reversed after the call.
        Select Case axis
            Case Axis.YAchse
                If yRangeCarSys.Diff < 0 Then
                    yRangeCarSys.Reverse()
                    Array.Reverse(gridArray)
                    isDifSaveReversed = True
                End If
            Case Axis.XAchse
                If xRangeCarSys.Diff < 0 Then
                    xRangeCarSys.Reverse()
                    Array.Reverse(gridArray)
                    isDifSaveReversed = True
                End If
        End Select

        Dim rangeCarSysInC As RangeF
        Select Case axis
            Case Axis.XAchse
                rangeCarSysInC = xRangeCarSys
            Case Axis.YAchse
                rangeCarSysInC = yRangeCarSys
        End Select

        '' ############################################################################ ''
        ''   Grid in Ticks uebesetzen
        '' ############################################################################ ''

        GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption, gridArray, gridDif, _grid, tickRang, tickLength, cMainGrid, cHilpGrid, ticks)

        '' #############################################################################################################################################################
        ''       Die Ticks auf die andere Seite drehen, wenn dif negativ ist
        '' #############################################################################################################################################################
        Dim i As Integer
        ' Ticks computed on the ascending range are mirrored inside the bounds: x becomes Left +
        ' Right - x + 2, so with Left 0 and Right 400 a tick at 100 moves to 302.
        If isDifSaveReversed Then
            Select Case axis
                Case Axis.YAchse
                    For i = 0 To ticks.Count - 1
                        ticks(i) = New Rectangle(ticks(i).Location.X, carSystemBounds.Top + carSystemBounds.Bottom - ticks(i).Location.Y + 2, ticks(i).Width, ticks(i).Height)
                    Next

                Case Axis.XAchse
                    For i = 0 To ticks.Count - 1
                        ticks(i) = New Rectangle(carSystemBounds.Left + carSystemBounds.Right - ticks(i).Location.X + 2, ticks(i).Location.Y, ticks(i).Width, ticks(i).Height)
                    Next

            End Select
        End If


        '' #############################################################################################################################################################
        ''       Randlinien hinzufügen
        '' #############################################################################################################################################################
        Select Case ticksOption


            ' Oben and Beide add a one-pixel border line along the top edge for X or the right
            ' edge for Y.
            Case ScalingTickOption.LinksUndRechtsOben, ScalingTickOption.LinksUndRechtsBeide

                Select Case axis
                    Case Axis.XAchse
                        '' ########################################################################################
                        '' ########################################################################################
                        ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Top, carSystemBounds.Width, 1))
                        '' ########################################################################################
                        '' ########################################################################################

                    Case Axis.YAchse
                        '' ########################################################################################
                        '' ########################################################################################
                        ticks.Add(New Rectangle(carSystemBounds.Right, carSystemBounds.Top, 1, carSystemBounds.Height))
                        '' ########################################################################################
                        '' ########################################################################################

                End Select

            Case Else
                '' => OK. No Ticks
        End Select

        Select Case ticksOption

            ' Unten and Beide add the bottom edge for X or the left edge for Y.
            Case ScalingTickOption.LinksUndRechtsUnten, ScalingTickOption.LinksUndRechtsBeide

                Select Case axis
                    Case Axis.XAchse
                        '' ########################################################################################
                        '' ########################################################################################
                        ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Bottom, carSystemBounds.Width, 1))
                        '' ########################################################################################
                        '' ########################################################################################

                    Case Axis.YAchse
                        '' ########################################################################################
                        '' ########################################################################################
                        ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Top, 1, carSystemBounds.Height))

                        '' ########################################################################################
                        '' ########################################################################################

                End Select

            Case Else
                '' => OK. No Ticks
        End Select

        Return ticks.ToArray

    End Function

    ''' <summary>
    ''' Adds a main tick for each grid value inside tickRang, on the sides ticksOption selects, then
    ''' between neighbouring values minor ticks every grid.hilpGrid and one middle tick at the
    ''' midpoint. The recursive calls pass Nothing as Grid, whose hilpGrid is 0, so they add main
    ''' ticks only.
    ''' </summary>
    Private Sub GetTicks(axis As Axis _
                        , carSystemBounds As Rectangle _
                        , xRangeCarSys As RangeF _
                        , yRangeCarSys As RangeF _
                        , ticksOption As ScalingTickOption _
                        , gridArray As Double() _
                        , gridDif As Double _
                        , grid As Grid _
                        , tickRang As RangeF _
                        , mainTickLength As Integer _
                        , helpTickLength As Integer _
                        , middleTickLength As Integer _
                        , ByRef ticks As List(Of Rectangle))


        '' ############################################################################ ''
        ''   Skalenteile finden
        '' ############################################################################ ''
        Dim rangeCarSysInC As RangeF
        Dim gridCoordinate As Integer
        Dim iR As Rectangle
        Dim i As Integer

        For i = 0 To gridArray.Length - 1

            '' ############################################################################ ''
            ''   Pixelkoordinate des Grids ermitteln
            '' ############################################################################ ''
            gridCoordinate = -1000
            Select Case axis
                Case Axis.XAchse
                    gridCoordinate = GetPositionX(carSystemBounds, xRangeCarSys, gridArray(i))
                Case Axis.YAchse
                    gridCoordinate = GetPositionY(carSystemBounds, yRangeCarSys, gridArray(i))

            End Select
            ' A value off the scale area skips its main tick but still reaches nxi, so minor ticks
            ' between it and the next value are still considered.
            If Not tickRang.Contains(gridCoordinate) Then
                GoTo nxi
            End If


            '' ############################################################################ ''
            ''   Haupt-Ticks
            '' ############################################################################ ''
            If ticksOption = ScalingTickOption.LinksUndRechtsOben OrElse ticksOption = ScalingTickOption.LinksUndRechtsBeide Then
                Select Case axis
                    Case Axis.XAchse
                        ' X ticks hang down from the top edge as 1-pixel-wide boxes of
                        ' mainTickLength height; Y ticks reach left from the right edge.
                        iR = New Rectangle(gridCoordinate, carSystemBounds.Top, 1, mainTickLength)
                    Case Axis.YAchse
                        iR = New Rectangle(carSystemBounds.Right - mainTickLength, gridCoordinate, mainTickLength, 1)
                End Select
                ticks.Add(iR)

            End If

            If ticksOption = ScalingTickOption.LinksUndRechtsUnten OrElse ticksOption = ScalingTickOption.LinksUndRechtsBeide Then
                Select Case axis
                    Case Axis.XAchse
                        ' Bottom and left ticks mirror the top and right ones at the opposite
                        ' edges.
                        iR = New Rectangle(gridCoordinate, carSystemBounds.Bottom - mainTickLength, 1, mainTickLength)
                    Case Axis.YAchse
                        iR = New Rectangle(carSystemBounds.Left, gridCoordinate, mainTickLength, 1)
                End Select
                ticks.Add(iR)
            End If

nxi:
            ' Minor ticks need a positive help step and a following grid value.
            If grid.hilpGrid > 0 AndAlso i + 1 < gridArray.Length Then

                Select Case axis
                    Case Axis.XAchse
                        rangeCarSysInC = xRangeCarSys
                    Case Axis.YAchse
                        rangeCarSysInC = yRangeCarSys
                End Select

                Dim gridArray1 As New List(Of Double)
                Dim counter As Integer = 0
                Dim nDigit As Integer = 1
                Dim pos As MidpointRounding = MidpointRounding.ToEven
                Dim rL As Double

                ' The midpoint, rounded to one decimal, gets the middle tick: grid values 20 and
                ' 30 give 25.
                rL = Math.Round((gridArray(i + 1) - gridArray(i)) / 2 + gridArray(i), nDigit, pos)

                Dim Dif As Double = Math.Abs(gridArray(i + 1) - gridArray(i))
                Dif /= grid.hilpGrid
                ' With more than 11 help steps between two grid values the method returns, and no
                ' further ticks are added for the rest of the array: 0 and 100 with help step 5
                ' give 20.
                If Dif > 11 Then Return
                Dim i1 As Double
                ' Steps from one grid value to the next by hilpGrid, rounding each to one decimal;
                ' the midpoint is skipped since it gets its own tick, so 20 to 30 by 1 keeps
                ' 20..30 without 25.
                For i1 = gridArray(i) To gridArray(i + 1) Step grid.hilpGrid
                    counter += 1
                    i1 = Math.Round(i1, nDigit, pos)
                    If i1 = rL Then Continue For
                    If rangeCarSysInC.Contains(i1) Then gridArray1.Add(i1)

                Next

                ' Fewer than two minor values add nothing.
                If gridArray1.Count = 0 OrElse gridArray1.Count = 1 Then

                ElseIf gridArray1.Count > 0 Then

                    ' Minor values are drawn with helpTickLength passed as their main length, then
                    ' the midpoint with middleTickLength.
                    Me.GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption, gridArray1.ToArray, gridDif, Nothing, tickRang, helpTickLength, 0, 0, ticks)
                    Me.GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption, {rL}, gridDif, Nothing, tickRang, middleTickLength, 0, 0, ticks)
                End If
            End If
        Next

    End Sub

#End Region

#Region "GetGrid()"
    Public Overridable Function GetGrid(axis As Axis _
                                        , rangeCarSys As RangeF _
                                        , containerWidth As Integer _
                                        , textWidth As Integer _
                                        , gridAuto As Boolean _
                                        , gridCount As Integer _
                                        , isDateAxis As Boolean) As Double

        '' ############################################################################ ''
        ''   Diff = 0 => Grid aus Min
        '' ############################################################################ ''
        If rangeCarSys.Diff = 0 Then
            ' A zero-width range returns 1 when it sits at 0 and its own Min otherwise, so 5..5
            ' gives 5.
            If rangeCarSys.Min = 0 Then Return 1
            Return rangeCarSys.Min
        End If

        ' A fixed gridCount divides the range evenly: 0..100 with 5 gives 20; the table scan and
        ' _grid are skipped.
        If gridCount > 0 Then Return Math.Abs(rangeCarSys.Diff / gridCount)

        If axis = Axis.YAchse Then
            ' Y axes count only half the container as space for labels: 300 becomes 150.
            containerWidth = containerWidth - containerWidth * 0.5
        ElseIf axis = Axis.XAchse Then
            If isDateAxis Then containerWidth = containerWidth - containerWidth * 0.0
        End If

        '' ############################################################################ ''
        ''   Ersten passenden Grid suchen
        '' ############################################################################ ''
        Dim grid As Grid = Nothing
        Dim gridArray As Grid()
        Dim labelCount As Double
        ' How many labels of textWidth fit: 600 / 80 = 7.5, stored as 8.
        Dim maxLabelCount As Integer = containerWidth / textWidth
        If isDateAxis Then
            gridArray = _gridArray_date
        Else
            gridArray = _gridArray_scale
        End If

        ' Takes the first entry in array order whose step gives no more labels than fit: range
        ' 0..1000 with 8 labels passes over steps 1 to 100 (100 still gives 10) and takes 250 (4
        ' labels). If none fits, the loop leaves the last entry in grid.
        For i = 0 To gridArray.Length - 1
            grid = gridArray(i)
            labelCount = Math.Abs(rangeCarSys.Diff) / grid.mainGrid
            If labelCount <= maxLabelCount Then Exit For
        Next

        ' Stored in _grid for GetTicks; the return converts the Grid to Double through its
        ' widening operator, i.e. mainGrid.
        _grid = grid
        Return grid

    End Function

    ''' <summary>
    ''' Largest gap between neighbouring values, or -1 for fewer than two values: 0, 20, 45 gives
    ''' 25.
    ''' </summary>
    Friend Function GetGridDiff(grids As Double()) As Double
        ' Array.Resize on Nothing creates an empty array, so the loop simply does not run.
        If grids Is Nothing Then Array.Resize(grids, 0)
        Dim diff As Double = -1
        For i = 0 To grids.Length - 2
            Dim val As Double = Math.Abs(grids(i + 1) - grids(i))
            If val > diff Then diff = val
        Next
        Return diff
    End Function
#End Region

#Region "GetLabels() und GetLabelRect()"

    Public Overridable Function GetLabels(axis As Axis _
                                        , rect As Rectangle _
                                        , xRangeCarSys As RangeF _
                                        , yRangeCarSys As RangeF _
                                        , grids As Double() _
                                        , textTemplate As String _
                                        , font As Font _
                                        , Optional autoFont As Boolean = False) As Rectangle()

        '' ############################################################################ ''
        ''   S1: SCALE RECTANGLE 
        '' ############################################################################ ''
        Dim rectT As Rectangle
        Dim labels As New List(Of Rectangle)

        Select Case axis
            Case Axis.XAchse
                ' Both axes pass xRangeCarSys, and GetLabelRect does not read its range argument,
                ' so the choice makes no difference.
                rectT = GetLabelRect(Axis.XAchse, rect, xRangeCarSys, textTemplate, font, 0, autoFont)

            Case Axis.YAchse
                rectT = GetLabelRect(Axis.YAchse, rect, xRangeCarSys, textTemplate, font, 0, autoFont)

        End Select
        ' autoFont makes GetLabelRect return an empty rectangle, and then two empty label boxes
        ' are returned.
        If rectT = Nothing Then Return New Rectangle() {Nothing, Nothing}
        rectT.Location = rect.Location

        Dim rLeft, rRight As Rectangle
        rRight = rectT
        rLeft = rectT
        Select Case axis
            Case Axis.XAchse
                rRight.Location = New Point(rect.Right - rectT.Width + 1, rect.Top)
            Case Axis.YAchse
                rRight.Location = New Point(rect.Left, rect.Bottom - rectT.Height + 1)
        End Select

        '' ############################################################################ ''
        ''   S2: GRID RANGE CALCULATION for (IN S3: VISIBLE_CHECK)
        '' ############################################################################ ''
        Dim iPoint As Integer
        Dim rect1 As Rectangle
        ' One label box per grid value, centred on its pixel: an X label 60 wide at column 200
        ' starts at 170.
        For i As Integer = 0 To grids.Length - 1
            rect1 = rectT

            Select Case axis
                Case Axis.XAchse
                    iPoint = GetPositionX(rect, xRangeCarSys, grids(i))
                    ' The half width is a Double; assigning it to the Integer rounds to the
                    ' nearest whole pixel, halves to even.
                    iPoint = iPoint - rectT.Width / 2
                    rect1.Location = New Point(iPoint, rect.Top)
                Case Axis.YAchse
                    rRight.Location = New Point(rect.Left, rect.Bottom - rectT.Height + 1)
                    iPoint = GetPositionY(rect, yRangeCarSys, grids(i))
                    iPoint = iPoint - rectT.Height / 2
                    rect1.Location = New Point(rect.Left, iPoint)
            End Select

            '' ############################################################################ ''
            ''   S3: VISIBLE_CHECK.
            '' ############################################################################ ''
            If rect.Contains(rect1) Then
            End If
            '' ############################################################################ ''
            ''   S4: LABEL RECTANGLE LIST COOLECTION
            '' ############################################################################ ''
            labels.Add(rect1)

        Next
        ' Every box is returned, even one sticking out of rect; DrawScaling later skips boxes not
        ' inside its bounds.
        Return labels.ToArray


    End Function

    Public Overridable Function GetLabelRect(axis As Axis _
                                          , rect As Rectangle _
                                          , scalingRange As RangeF _
                                          , textTemplate As String _
                                          , font As Font _
                                          , minimumThick As Integer _
                                          , Optional ByVal autoFont As Boolean = False) As Rectangle


        '' ############################################################################ ''
        ''   S1 CHECK
        '' ############################################################################ ''
        Dim rectT As Rectangle = Nothing
        Dim tSize As Size
        ' autoFont returns an empty rectangle at once.
        If autoFont Then
            Return rectT

        ElseIf Not autoFont Then
            Select Case axis
                Case Axis.YAchse
                    ' minimumThick is a minimum width for Y labels and a minimum height for X
                    ' labels.
                    tSize = GetLabelSize(textTemplate, font, New Size(minimumThick, 0))
                Case Axis.XAchse
                    tSize = GetLabelSize(textTemplate, font, New Size(0, minimumThick))
            End Select

            '' ############################################################################ ################################################
            ''   Enthaelt Korrekturen.
            '' ############################################################################ ############################################################################
            rectT = New Rectangle(rect.X, rect.Y, tSize.Width, tSize.Height)
            ' X labels take the full height of rect and Y labels its full width; the measured size
            ' fixes only the other dimension.
            Select Case axis
                Case Axis.XAchse
                    rectT.Size = New Size(rectT.Width, rect.Height)
                Case Axis.YAchse
                    rectT.Size = New Size(rect.Width, rectT.Height)
            End Select
            ' Intersect trims the box to rect, so a label template wider than the scale area is
            ' cut.
            rectT.Intersect(rect)

        End If
        Return rectT

    End Function

    Public Overridable Function GetLabelSize(textTemplate As String _
                                          , font As Font _
                                          , minimumSize As Size) As Size

        '' ############################################################################ ########################################################################################
        ''   Enthaelt Korrekturen.
        ''   Breite und Hoehe kann auch auf Null gesetzt. Dann wird der Height oder Width nicht korrigiert.
        '' ############################################################################ ##############################################################################################

        '' ############################################################################ ##############################################################################################
        ''   S1 Size-Berechnung : Festlegung der größen der Beschriftungsunterelemente.
        ''   Es wird als Platzhalter, nur  textTemplate, als unter font verarbeiteter Text genommen.
        '' ############################################################################ ############################################################################################
        Dim rectT As Size = TextRenderer.MeasureText(textTemplate, font)
        rectT += New Size(2, 0)

        '' ############################################################################ ##############################################################################################
        ''   NameLabel retangle size adjustement
        '' ############################################################################ ##############################################################################################
        If minimumSize.Width > 0 AndAlso rectT.Width < minimumSize.Width Then
            rectT = New Size(minimumSize.Width, rectT.Height)
        End If
        If minimumSize.Height > 0 AndAlso rectT.Height < minimumSize.Height Then
            rectT = New Size(rectT.Width, minimumSize.Height)
        End If

        Return rectT

    End Function

    Public Overridable Function DrawRangeXtext(g As Graphics _
                                            , axis As Axis _
                                            , s As String _
                                            , sFont As Font _
                                            , sRect As Rectangle _
                                            , sForeColor As Brush _
                                            , sBackColor As Color) As Rectangle

    End Function

    ''' <summary>
    ''' Formats one scale value. Without a start date, or for a negative value, it returns the
    ''' number followed by the unit, so 12 with unit "V" gives "12V". Otherwise the value is read as
    ''' milliseconds after startDate (or before nowDate when that is set) and the placeholders of
    ''' rangeDisplayFormat are filled, with the grid spacing deciding how much time detail {time}
    ''' shows.
    ''' </summary>
    Protected Friend Overridable Function GetFormatted(rawValue As Double _
                                                       , unit As String _
                                                       , rangeCarSys As RangeF _
                                                       , startDate As Date _
                                                       , nowDate As Date _
                                                       , rangeDisplayFormat As String _
                                                       , rangeXgridAuto As Boolean _
                                                       , grids As Double() _
                                                       , gridShift As Double) As String

        '' ############################################################################ ''
        ''   Kein Datum => Wert mit Einheit
        '' ############################################################################ ''
        If startDate = EmptyDate OrElse rawValue < 0 Then Return rawValue.ToString() & unit

        Dim gridDiff As Double
        Dim gridIsSmall As Boolean
        Dim valueDate As Date
        Dim text, key As String
        Dim sign As String = ""
        Dim calcDate As Date
        ' With a nowDate, labels count back from it: value 5000 is five seconds before nowDate.
        If nowDate.Ticks <> 0 Then
            calcDate = nowDate.AddMilliseconds(-rawValue)
            If startDate <> calcDate Then sign = "-"
            valueDate = calcDate
        Else
            valueDate = startDate.AddMilliseconds(rawValue)
        End If

        ' A slash in the format becomes a line break and {day} the weekday name, so
        ' "{date}/{time}" gives two lines.
        text = rangeDisplayFormat
        key = "/"
        If text.Contains(key) Then text = text.Replace(key, vbCrLf)
        key = "{day}"
        If text.Contains(key) Then text = text.Replace(key, valueDate.DayOfWeek.ToString())

        '' ############################################################################ ''
        ''   Grid-Abstand ermitteln
        '' ############################################################################ ''
        gridDiff = -1
        gridIsSmall = False
        Dim diff1, diff2 As Double
        Dim i As Integer
        Dim timeText As String
        ' Grid spacing: two values give their gap and mark the grid small; three give the larger
        ' gap; more take the gap between the second and third values, the first and last being the
        ' extra values from GetGrids; fewer than two use the range width.
        Select Case grids.Length
            Case 2
                gridDiff = Math.Abs(grids(1) - grids(0))
                gridIsSmall = True
            Case 3
                diff1 = Math.Abs(grids(1) - grids(0))
                diff2 = Math.Abs(grids(2) - grids(1))
                If diff1 > diff2 Then
                    gridDiff = diff1
                Else
                    gridDiff = diff2
                End If
            Case Is > 3
                For i = 2 To grids.Length - 2
                    gridDiff = Math.Abs(grids(i) - grids(i - 1))
                    Exit For
                Next
            Case Is < 2
                gridDiff = rangeCarSys.Diff
        End Select
        ' Steps under one second also count as small, which adds milliseconds to {time}.
        gridIsSmall = gridIsSmall OrElse gridDiff < msProSS

        '' ############################################################################ ''
        ''   {time}
        '' ############################################################################ ''
        key = "{time}"
        If text.Contains(key) Then
            ' Auto mode: a value with any time part shows the long time string.
            If rangeXgridAuto Then
                timeText = Nothing
                If valueDate.Second > 0 OrElse valueDate.Hour > 0 OrElse valueDate.Minute > 0 OrElse valueDate.Millisecond > 0 Then
                    timeText = valueDate.ToLongTimeString()
                Else
                    ' At exact midnight the weekday enum name is upper-cased and cut to three
                    ' letters, so Monday midnight gives "MON 00:00" after the Format below.
                    timeText = valueDate.DayOfWeek.ToString().ToUpper().Substring(0, 3) & "{0}"
                End If
                ' Small grids, or inner values (not Min or Max) with milliseconds, append
                ' three-digit milliseconds and drop the placeholder, so Monday midnight then reads
                ' "MON 000".
                If gridIsSmall OrElse (valueDate.Millisecond > 0 AndAlso (rawValue <> rangeCarSys.Min AndAlso rawValue <> rangeCarSys.Max)) Then
                    timeText = timeText & " " & valueDate.Millisecond.ToString("000")
                    timeText = timeText.Replace("{0}", String.Empty)
                End If
                timeText = String.Format(timeText, " 00:00")
                text = text.Replace(key, timeText)
            Else
                ' Without auto mode, milliseconds are appended for small grids or ranges narrower
                ' than 5000 ms, unless the format also contains {sw}.
                If Not rangeDisplayFormat.Contains("{sw}") AndAlso (gridIsSmall OrElse Math.Abs(rangeCarSys.Diff) < 5000) Then
                    text = text.Replace(key, valueDate.ToLongTimeString() & " " & valueDate.Millisecond.ToString("000"))
                Else
                    text = text.Replace(key, valueDate.ToLongTimeString())
                End If
            End If
        End If

        ' {date} uses the short date string and {ms} the raw value.
        key = "{date}"
        If text.Contains(key) Then text = text.Replace(key, valueDate.ToShortDateString())
        key = "{ms}"
        If text.Contains(key) Then text = text.Replace(key, CStr(rawValue))
        key = "{sw}"
        ' {sw} is filled by Basics.GetElapsedDateToShortDate from the start date, the value date
        ' and the grid spacing.
        If text.Contains(key) Then text = text.Replace(key, Basics.GetElapsedDateToShortDate(startDate, valueDate, gridDiff))

        Return text

    End Function
#End Region


#Region "Scale Main DrawGrids ..."
    Public Overridable Sub DrawScaling(g As Graphics _
                                       , carSystemBounds As Rectangle _
                                       , axis As Axis _
                                       , foreColor As Color _
                                       , backColor As Color _
                                       , textAlign As ContentAlignment _
                                       , labelArray As Rectangle() _
                                       , grids As Double() _
                                       , gridShift As Integer _
                                       , unitTodraw As String _
                                       , font As Font _
                                       , rangeCarSys As RangeF _
                                       , startDate As Date _
                                       , rangeDisplayFormat As String _
                                       , rangeXgridAuto As Boolean)


        ' endDate stays Nothing, so GetFormatted always counts forward from startDate here.
        Dim endDate As Date = Nothing
        If g Is Nothing Then Return
        If labelArray Is Nothing Then Return

        ' Nothing is drawn in Color.Transparent or Color.Empty text.
        Select Case foreColor
            Case Color.Transparent, Color.Empty
                Return
        End Select
        Using sF As StringFormat = New StringFormat
            ' Maps textAlign onto both alignments of the StringFormat.
            AlignToStringFormat(textAlign, sF)
            Using bg As New SolidBrush(backColor)
                Using fg As New SolidBrush(foreColor)

                    '' Gibt es ein Label mehr als Grids, wird grid(0) als letzter Grid angehängt.
                    If labelArray.Length = grids.Length + 1 Then
                        ' ReDim Preserve makes a new array, so the caller's grid array is not
                        ' extended.
                        ReDim Preserve grids(grids.Length)
                        grids(grids.Length - 1) = grids(0)
                    End If


                    Dim xC, xD, d As Integer

                    '' ############################################################################ ################################################################################
                    ''   Labels ausgeben
                    '' ############################################################################ ##############################################################################################
                    For xC = 0 To grids.Length - 1
                        ' Missing or empty label boxes are skipped, and so is any box not wholly
                        ' inside carSystemBounds.
                        If xC >= labelArray.Length OrElse labelArray(xC) = EmptyRectangle Then Continue For
                        If Not carSystemBounds.Contains(labelArray(xC)) Then Continue For
                        ' The whole grid array and the shift go along so GetFormatted can judge
                        ' the spacing.
                        Dim t As String = GetFormatted(grids(xC), unitTodraw, rangeCarSys, startDate, endDate, rangeDisplayFormat, rangeXgridAuto, grids, gridShift)
                        Dim tSize As Size = TextRenderer.MeasureText(t, font)

                        xD = tSize.Width
                        ' A box narrower than its text grows by the shortfall plus 3: text 70 in a
                        ' 60 box gives d 13. The first label grows right, the last grows left
                        ' (shift -13), others grow both ways (shift -6.5, stored as -6).
                        If labelArray(xC).Width < xD Then
                            d = xD - labelArray(xC).Width + 3
                            Dim ofs As Integer
                            If xC = 0 Then
                                ofs = 0
                            ElseIf xC = grids.Length - 1 Then
                                ofs = -1 * d
                            Else
                                ofs = -1 * d / 2
                            End If
                            ' The widened box is written into labelArray, which is the caller's
                            ' array.
                            labelArray(xC).Location += New Point(ofs, 0)
                            labelArray(xC).Width += d

                        End If

                        ' Background is filled only for colors other than Color.Empty and
                        ' Color.Transparent.
                        Select Case backColor
                            Case Color.Empty
                            Case Color.Transparent
                                ''Do nothing
                            Case Else
                                g.FillRectangle(bg, labelArray(xC))
                        End Select

                        g.DrawString(t, font, fg, labelArray(xC), sF)
                    Next

                End Using
            End Using
        End Using

    End Sub
#End Region

    Public Overridable Function DrawZoomPxl(g As Graphics _
                                            , p1 As Point _
                                            , p2 As Point _
                                            , foreColor As Color _
                                            , backColor As Color) As Rectangle


        ' The points are already pixels; the ranges are Nothing and pointsUnitIsInPixel True, so
        ' no mapping takes place.
        Return DrawMouseRect(g, Nothing, Nothing, Nothing, New OsiPointF(p1.X, p1.Y), New OsiPointF(p2.X, p2.Y), foreColor, backColor, True)

    End Function

    Public Overridable Function DrawZoomNet(g As Graphics _
                                            , rect As Rectangle _
                                            , xRangeCarSys As RangeF _
                                            , yRangeCarSys As RangeF _
                                            , p1 As OsiPointF _
                                            , p2 As OsiPointF _
                                            , foreColor As Color _
                                            , backColor As Color) As Rectangle

        ' Points in chart values are mapped to pixels before the frame is drawn.
        Return DrawMouseRect(g, rect, xRangeCarSys, yRangeCarSys, p1, p2, foreColor, backColor, False)
    End Function

    Protected Overridable Function DrawMouseRect(g As Graphics _
                                            , rect As Rectangle _
                                            , xRangeCarSys As RangeF _
                                            , yRangeCarSys As RangeF _
                                            , p1 As OsiPointF _
                                            , p2 As OsiPointF _
                                            , foreColor As Color _
                                            , backColor As Color _
                                            , pointsUnitIsInPixel As Boolean) As Rectangle

        '' ############################################################################ ################################################################################
        ''   Param-Check
        ''   Wenn Param-Check FALSE => NICHTS WIRD GEZEICHNET.
        '' ############################################################################ ##############################################################################################
        If p1 = p2 Then Return Nothing
        ' A coordinate equal to OutOfRange, as GetMousePoint returns for a pointer outside the
        ' area, draws nothing.
        If p1.X = OutOfRange Then Return Nothing
        If p1.Y = OutOfRange Then Return Nothing
        If p2.X = OutOfRange Then Return Nothing
        If p2.Y = OutOfRange Then Return Nothing

        '' ############################################################################ ##############################################################################################
        '' ############################################################################ ##############################################################################################
        Dim pF1, pF2 As Point
        If Not pointsUnitIsInPixel Then
            pF1 = MousePointToPosition(rect, xRangeCarSys, yRangeCarSys, p1)
            pF2 = MousePointToPosition(rect, xRangeCarSys, yRangeCarSys, p2)
        Else
            ' CInt rounds to the nearest integer, halves to even.
            pF1 = New Point(CInt(p1.X), CInt(p1.Y))
            pF2 = New Point(CInt(p2.X), CInt(p2.Y))
        End If

        '' ############################################################################ ##############################################################################################
        '' p1 und p2 sind schon in Point Format gebracht.
        '' ############################################################################ ##############################################################################################
        Dim rectZoom As Rectangle = DrawingEx.GetNormalizedRectangle(pF1, pF2)
        ' The rectangle from DrawingEx.GetNormalizedRectangle is drawn as a focus frame in the two
        ' colours and returned.
        ControlPaint.DrawFocusRectangle(g, rectZoom, foreColor, backColor)
        Return rectZoom


    End Function

    Public Overridable Function MousePointToPosition(rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointF As OsiPointF) As Point
        ' Used by DrawMouseRect for points given in chart values.
        Return New Point(GetPositionX(rect, xRangeCarSys, pointF.X), GetPositionY(rect, yRangeCarSys, pointF.Y))
    End Function

    ''' <summary>
    ''' Splits a ContentAlignment into its vertical part (LineAlignment) and horizontal part
    ''' (Alignment): MiddleRight gives Center and Far.
    ''' </summary>
    Public Overridable Sub AlignToStringFormat(textAlign As ContentAlignment, stringFormat As StringFormat)


        '' ############################################################################ ################################################################################
        ''   StringFormat initialisation and Set
        '' ############################################################################ ##############################################################################################
        Select Case textAlign
            Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                stringFormat.LineAlignment = StringAlignment.Near
            Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                stringFormat.LineAlignment = StringAlignment.Center
            Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                stringFormat.LineAlignment = StringAlignment.Far
        End Select
        Select Case textAlign
            Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                stringFormat.Alignment = StringAlignment.Near
            Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                stringFormat.Alignment = StringAlignment.Center
            Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                stringFormat.Alignment = StringAlignment.Far
        End Select

    End Sub

    Public Overridable Sub DrawTicks(g As Graphics _
                                     , color As Color _
                                     , tickArray As Rectangle())
        If g Is Nothing Then Return
        If tickArray Is Nothing Then Return
        If tickArray.Length = 0 Then Return

        Select Case color
            Case Color.Transparent, Color.Empty
                Return
        End Select

        '' ############################################################################ ########################################################################################
        ''   Draw
        '' ############################################################################ ############################################################################################
        Dim rectEmpty As New Rectangle
        ' One pen for all ticks, disposed after the loop.
        Using pen = New Pen(color)

            For i = 0 To tickArray.Length - 1

                ' Empty rectangles, such as those from skipped labels, are ignored.
                If tickArray(i) = rectEmpty Then Continue For
                Select Case color
                    Case Color.Empty
                        '''' => OK. No Ticks
                    Case Color.Transparent
                        '' => nichts zeichnen
                    Case Else
                        ' Boxes at most 1 wide become vertical lines from Top to Bottom, boxes at
                        ' most 1 high horizontal lines, larger ones are outlined: (100, 0, 1, 19)
                        ' becomes the line from (100,0) to (100,19).
                        If tickArray(i).Width > 0 OrElse tickArray(i).Height > 0 Then
                            If tickArray(i).Width <= 1 Then
                                With tickArray(i)
                                    g.DrawLine(pen, .Left, .Top, .Left, .Bottom)
                                End With
                            ElseIf tickArray(i).Height <= 1 Then
                                With tickArray(i)
                                    g.DrawLine(pen, .Left, .Top, .Right, .Top)
                                End With
                            Else
                                g.DrawRectangle(pen, tickArray(i))
                            End If
                        End If
                End Select
            Next

        End Using

    End Sub

#End Region

#Region "EmptyField,Containts(),(X|Y)ToCarSys() und GetPosition(X|Y)()"

#Region "Containts()"

    Public Overridable Function Containts(xRangeCarSys As RangeF _
                                        , yRangeCarSys As RangeF _
                                        , x As Double _
                                        , y As Double) As Boolean


        ' Both ranges are made ascending before the Contains tests, so a reversed axis still
        ' answers correctly.
        If xRangeCarSys.Diff < 0 Then xRangeCarSys.Reverse()
        If yRangeCarSys.Diff < 0 Then yRangeCarSys.Reverse()
        If Not xRangeCarSys.Contains(x) OrElse Not yRangeCarSys.Contains(y) Then Return False
        Return True
    End Function

    <DebuggerNonUserCode()>
    Public Overridable Function Containts(xRangeCarSys As RangeF _
                                          , yRangeCarSys As RangeF _
                                          , pF As OsiPointF) As Boolean
        Return Containts(xRangeCarSys, yRangeCarSys, pF.X, pF.Y)

    End Function

#End Region

#Region "GetPosition(X|Y)()"

    <DebuggerNonUserCode()>
    Public Overridable Function GetPositionX(rectX As Rectangle _
                                         , xRangeCarSys As RangeF _
                                         , value As Double) As Double


        ' Pairs the X range with (Left, Right) and passes the width range field, whose CC y()
        ' applies unless it equals _emptyRangeF.
        Return y(x:=value _
                           , xRange:=xRangeCarSys _
                           , yRange:=New RangeF(rectX.Left, rectX.Right) _
                           , screenPixelValidRangeF:=_screenPixelValidWidthRangeF)


    End Function

    <DebuggerNonUserCode()>
    Public Overridable Function GetPositionY(yRect As Rectangle _
                                         , yRangeCarSys As RangeF _
                                         , value As Double) As Double


        ' Pairs the Y range with (Bottom, Top), so the range Min is associated with the lower
        ' edge, since screen rows grow downward.
        Return y(x:=value _
                           , xRange:=yRangeCarSys _
                           , yRange:=New RangeF(yRect.Bottom, yRect.Top) _
                           , screenPixelValidRangeF:=_screenPixelValidHeightRangeF)


    End Function

    <DebuggerNonUserCode()>
    Public Overridable Function GetCarSysX(xRect As Rectangle _
                                             , xRangeCarSys As RangeF _
                                             , positionX As Integer _
                                             , Optional round As Boolean = False) As Double


        ' Inverse of GetPositionX with no CC step; round chooses yRound, which rounds away from
        ' zero.
        If round Then
            Return yRound(positionX _
                      , New RangeF(xRect.Left, xRect.Right) _
                      , xRangeCarSys)
        Else
            Return y(positionX _
                      , New RangeF(xRect.Left, xRect.Right) _
                      , xRangeCarSys)
        End If

    End Function

    <DebuggerNonUserCode()>
    Public Overridable Function GetCarSysY(yRect As Rectangle _
                                             , yRangeCarSys As RangeF _
                                             , positionY As Integer _
                                             , Optional round As Boolean = False) As Double


        ' The inverse pairs (Top, Bottom) with (Max, Min), the same orientation as GetPositionY.
        If round Then
            Return yRound(positionY _
                      , New RangeF(yRect.Top, yRect.Bottom) _
                      , New RangeF(yRangeCarSys.Max, yRangeCarSys.Min))
        Else
            Return y(positionY _
                      , New RangeF(yRect.Top, yRect.Bottom) _
                      , New RangeF(yRangeCarSys.Max, yRangeCarSys.Min))
        End If


    End Function

#End Region

#Region "y() und yRound()"

    ''' <summary>
    ''' Berechnet y() und rundet das Ergebnis.
    ''' </summary>
    ''' <param name="x">x</param>
    ''' <param name="xRange"></param>
    ''' <param name="yRange"></param>
    ''' <returns></returns>
    <DebuggerNonUserCode()>
    Protected Overridable Function yRound(x As Double, xRange As RangeF, yRange As RangeF) As Double

        '' ############################################################################ ##############################################################################################
        ''   S1 - Y() Errechnen
        '' ############################################################################ ##############################################################################################
        Dim y As Double = Me.y(x, xRange, yRange)

        '' ############################################################################ ############################################################################################
        ''   S2 - Runden
        '' ############################################################################ ############################################################################################
        If yRange.Diff < 0 Then yRange.Reverse()
        ' The value is rounded away from zero and then truncated: 3.2 gives 4, 3.0 stays 3,
        ' -2.5 gives -3, and 0 stays 0.
        If y > 0 Then
            y = Math.Ceiling(y)
        ElseIf y < 0 Then
            y = Math.Floor(y)
        End If
        yRange.CC(y)
        y = Math.Truncate(y)

        Return y

    End Function

    Protected Overridable Function y(x As Double, xRange As RangeF, yRange As RangeF) As Double
        ' Passes _emptyRangeF, so y() returns the mapped value without a CC step.
        Return y(x, xRange, yRange, _emptyRangeF)
    End Function

    ''' <summary>
    ''' OutOfRange passes straight through unchanged, so a coordinate marked out of range stays
    ''' marked after mapping; any other x is mapped by _linearEqX.GetY from xRange into yRange.
    ''' </summary>
    Protected Overridable Function y(x As Double, xRange As RangeF, yRange As RangeF, screenPixelValidRangeF As RangeF) As Double


        '' ############################################################################ ################################################################################
        '' ############################################################################ ##############################################################################################
        If x = OutOfRange Then Return OutOfRange

        If xRange.Diff <= 0 Then
        End If
        If yRange.Diff = 0 Then
        End If

        Dim yValue As Double = _linearEqX.GetY(x, xRange, yRange)
        ' CC of the given range is applied only when a range other than _emptyRangeF is passed.
        If screenPixelValidRangeF <> _emptyRangeF Then yValue = screenPixelValidRangeF.CC(yValue)
        Return yValue

    End Function

#End Region

#End Region

#Region "GetRectangleFromPadding() und GetMousePoint()"

    <DebuggerNonUserCode()>
    Public Overridable Function GetRectangleFromPadding(carSysBoundsTotal As Rectangle, padding As Padding) As Rectangle
        ' Shrinks by the padding on each side: bounds (0,0,400,300) with left 10, top 20, right
        ' 10, bottom 20 give (10,20,380,260).
        Return New Rectangle(carSysBoundsTotal.Location + New Point(padding.Left, padding.Top) _
                             , carSysBoundsTotal.Size - New Size(padding.Left + padding.Right, padding.Top + padding.Bottom))

    End Function

    Public Overridable Function GetMousePoint(carSysContainerControl As Control _
                                              , carSysBounds_Effektive As Rectangle _
                                              , xRangeCarSys As RangeF _
                                              , yRangeCarSys As RangeF _
                                              , Optional limitIfOutOfRange As Boolean = False _
                                              , Optional round As Boolean = False) As OsiPointF

        '' ############################################################################ ##############################################################################################
        ''   MousePosition holen und wen out of && limitIfOutOfRange => Kordinate anpassen.
        '' ############################################################################ ##############################################################################################
        Dim pointScreeen As Point
        pointScreeen = GetMousePoint(carSysContainerControl)

        ' Rectangle.Contains excludes Right and Bottom, so a pointer on those edges counts as
        ' outside.
        If Not carSysBounds_Effektive.Contains(pointScreeen) Then
            If limitIfOutOfRange Then
                ' With limitIfOutOfRange the pointer is pushed onto the nearest edge; Right and
                ' Bottom themselves are allowed here.
                If pointScreeen.X < carSysBounds_Effektive.Left Then pointScreeen.X = carSysBounds_Effektive.Left
                If pointScreeen.X > carSysBounds_Effektive.Right Then pointScreeen.X = carSysBounds_Effektive.Right
                If pointScreeen.Y < carSysBounds_Effektive.Top Then pointScreeen.Y = carSysBounds_Effektive.Top
                If pointScreeen.Y > carSysBounds_Effektive.Bottom Then pointScreeen.Y = carSysBounds_Effektive.Bottom


            Else
                ' Otherwise both coordinates are OutOfRange, which y() passes through and
                ' DrawMouseRect refuses to draw.
                Return New OsiPointF(OutOfRange, OutOfRange)

            End If

        End If

        '' ############################################################################ ##############################################################################################
        ''   Point-Position To CarSys-Position
        '' ############################################################################ ##############################################################################################
        Dim xF, yF As Double
        ' Mapped back to chart values, rounded away from zero when round is True.
        xF = GetCarSysX(carSysBounds_Effektive, xRangeCarSys, pointScreeen.X, round)
        yF = GetCarSysY(carSysBounds_Effektive, yRangeCarSys, pointScreeen.Y, round)


        '' ############################################################################ ################################################################################
        ''   CType(Point, iPointF)
        '' ############################################################################ ##############################################################################################
        Return New OsiPointF(xF, yF)
    End Function

#Region "GetTextTemplate()"
    Protected Friend Function GetTextTemplate(rangeCarSys As RangeF, unit As String, sampleDate As Date, rangeDisplayFormat As String, rangeGridAuto As Boolean) As String

        Const SPACER As Integer = 2
        Dim sBefor As String
        Dim sAfter As String
        Dim grid() As Double
        Dim maxT As String
        Dim minT As String

        ' Two spaces on each side widen the template.
        sAfter = Space(SPACER)
        sBefor = Space(SPACER)
        ' Passing only Min and Max makes GetFormatted see two grid values and treat the grid as
        ' small, so auto-mode time labels include milliseconds in the template.
        grid = New Double() {rangeCarSys.Min, rangeCarSys.Max}

        ' nowDate Nothing makes the text count forward from sampleDate; gridShift Nothing becomes
        ' 0.
        maxT = sBefor & GetFormatted(rangeCarSys.Max, unit, rangeCarSys, sampleDate, Nothing, rangeDisplayFormat, rangeGridAuto, grid, Nothing) & sAfter
        ' The longer of the two formatted ends is returned as template; with equal lengths the Min
        ' text is used.
        minT = sBefor & GetFormatted(rangeCarSys.Min, unit, rangeCarSys, sampleDate, Nothing, rangeDisplayFormat, rangeGridAuto, grid, Nothing) & sAfter

        '' ############################################################################ ##############################################################################################
        ''   Das Test-Label hat ein startDate : rangeXGrid = false. Im Differenz ist das uninteressant. Das startDate muss existieren.
        '' ############################################################################ ##############################################################################################
        If maxT.Length > minT.Length Then Return maxT Else Return minT

    End Function


#End Region

#End Region

#End Region

#End Region

#Region "Grid"

    ''' <summary>
    ''' Main and help step of one scale level, already multiplied by the unit factor.
    ''' </summary>
    <DebuggerDisplay("{ToString}")>
    Public Structure Grid
        Public mainGrid As Double
        Public hilpGrid As Double

        ''' <summary>
        ''' The two-argument form sets the help step to a tenth of the main step: Grid(10, 5) gives
        ''' main 50 and help 5.
        ''' </summary>
        Public Sub New(factor As Double, mainGrid As Double)
            Me.New(factor, mainGrid, mainGrid / 10)
        End Sub

        Public Sub New(factor As Double, mainGrid As Double, hilpGrid As Double)
            Me.mainGrid = factor * mainGrid
            Me.hilpGrid = factor * hilpGrid
        End Sub

        ''' <summary>
        ''' Lets a Grid be used where a Double is expected, as in GetGrid's return; only mainGrid is
        ''' kept.
        ''' </summary>
        Public Shared Widening Operator CType(obj As Grid) As Double
            Return obj.mainGrid
        End Operator

        ''' <summary>
        ''' Shown in the debugger through DebuggerDisplay, e.g. "50, help=5".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}, help={1}", mainGrid, hilpGrid)
        End Function
    End Structure

#End Region

End Class
