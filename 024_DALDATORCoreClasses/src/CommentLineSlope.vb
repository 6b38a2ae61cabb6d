Imports System
Imports System.ComponentModel

Imports System.Drawing
Imports System.Drawing.Drawing2D


Imports Microsoft.VisualBasic

''' <summary>
''' Comment line that also draws a filled slope triangle and appends five lines of slope data below
''' the comment text.
''' </summary>
<Serializable()> _
Public Class CommentLineSlope

    Inherits DALDATOR.Core.Classes.CommentLine

#Region " Local Definitions and Declarations "

    ''' <summary>
    ''' Unit label and the factor that scales a per-millisecond slope into that unit.
    ''' </summary>
    Private Structure timeData

        Friend Unit As String
        Friend Factor As Integer

        Public Sub New(unit As String, factor As Integer)
            Me.Unit = unit
            Me.Factor = factor
        End Sub

    End Structure

#End Region

#Region " Local Variables "

    Private _slopeFont As Font
    Private _slopeText As String
    Private _slopePath As GraphicsPath
    Private _slopeInvalidate As Boolean
    Private _slopePen As Pen
    Private _slopeLightPen As Pen

    Private _timeData___ms As timeData
    Private _timeData__sec As timeData
    Private _timeData__min As timeData
    Private _timeData_hour As timeData
    Private _timeData__day As timeData

#End Region

#Region " Overriden properties "

    Public Overrides Property Font() As Font
        Get
            ' Get the font of our slope data if possible
            ' otherwise fall back to the font that is specified for the
            ' original line.
            If _slopeFont IsNot Nothing Then Return _slopeFont
            'end if
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            MyBase.Font = value
        End Set
    End Property
    'end Font

    Private ReadOnly Property TotalText() As String
        Get
            ' Without slope data only the comment text is shown. Otherwise the slope block follows
            ' on a new line.
            If String.IsNullOrEmpty(_slopeText) Then Return MyBase.Text
            Return MyBase.Text & vbCrLf & _slopeText
        End Get
    End Property
    'end TotalText

    Public Overrides Property Color() As Color
        Get
            Return MyBase.Color
        End Get
        Set(ByVal value As Color)

            MyBase.Color = value
            ' The light pen is updated only together with the slope pen, so both must exist or
            ' neither must.
            If _slopePen IsNot Nothing Then

                _slopePen.Color = value

                ' Change the light pen according to the new color
                _slopeLightPen.Color = System.Drawing.Color.FromArgb(20, value)

            End If
        End Set
    End Property
    'end Color

#End Region

#Region " Overriden Methods "

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' All four slope resources are freed only when _slopeFont is set, so they have to be
        ' created together.
        MyBase.Dispose(disposing)
        ' Free the resources
        If _slopeFont IsNot Nothing Then

            _slopeFont.Dispose()
            _slopeFont = Nothing

            _slopePen.Dispose()
            _slopePen = Nothing
            _slopeLightPen.Dispose()
            _slopeLightPen = Nothing

            _slopePath.Dispose()
            _slopePath = Nothing

        End If
        'end if
    End Sub
    'end Dispose 

    Public Overrides Sub Draw(g As Graphics)

        ' The slope text is rebuilt on every draw, before the base class draws the text, so it
        ' always matches the current points.
        setStateSlopeData(g)

        ' Create the graphic path of the arrow for the slope
        ' so we can use it afterwards on the Hit test and to fill it.

        If _slopeInvalidate Then

            ' calculate the data again for the slope path
            ' so also the hit test rectangle will be recalculated.

            _slopeInvalidate = False
            ' The path is only rebuilt when one already exists. Invalidate only sets a flag, and
            ' the work happens here.
            If (_slopePath Is Nothing) = False Then
                _slopePath?.Dispose()

                _slopePath = New GraphicsPath()

                ' The triangle runs from the start point to the end point, then to the end point's
                ' X at the start point's Y, and closes. For example, (0,0) to (10,5) gives (0,0),
                ' (10,5), (10,0).
                _slopePath.AddLine(StartPoint, EndPoint)
                _slopePath.AddLine(EndPoint, New Point(EndPoint.X, StartPoint.Y))
                _slopePath.CloseFigure()
            End If
            'end if

        End If
        'end if

        ' Fill the graphic path with the light color
        ' of the slope.
        g.FillPath(_slopeLightPen.Brush, _slopePath)

        ' Draw the line with the 2points and the slope data
        MyBase.Draw(g)

        ' Draw the label of the start point
        g.DrawString("P1", Me.Font, _slopePen.Brush, StartPoint + New Point(5, 5))

    End Sub
    'end Draw

    ' Overridden to invalidate our slope path
    ' otherwise the path doesn't expand if rotating the arrow
    Public Overrides Sub Invalidate()
        MyBase.Invalidate()
        _slopeInvalidate = True
    End Sub
    'end Invalidate

    ' Check the path with the point to get a match if the mouse is over the path.
    Public Overrides Function PointInObject(x As Integer, y As Integer) As Boolean
        ' The slope fill is tested before the line itself.
        If pointInSlopePath(x, y) Then Return True
        Return MyBase.PointInObject(x, y)
    End Function
    'end PointInObject

    Public Overrides Function HitTest(ByVal point As Point) As Integer
        ' A result of 0 means the body, a positive result is a handle number, and -1 means no hit.
        Dim Result As Integer = MyBase.HitTest(point)
        Select Case Result

            Case 0

                ' Ignore the point in the slope path
                ' when we hit the body (text) of the line
                Return 0

            Case -1
                ' Only set the return true if a hit test has occurs somewhere else.
                ' This way the the slope path doesn't cover the point if a 
                ' rectangle is below it.
                If pointInSlopePath(point.X, point.Y) Then Return 0

                Return -1

            Case Is > 0
                ' Handles win over the fill, so they stay draggable inside the triangle.
                Return Result

        End Select
    End Function
    'end HitTest

#End Region

#Region " Local Methods "

    Private Function pointInSlopePath(x As Integer, y As Integer) As Boolean
        ' With no path, nothing counts as a hit.
        If _slopePath IsNot Nothing AndAlso _slopePath.IsVisible(x, y) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds the five-line slope text from the stored chart coordinates, not from screen points.
    ''' </summary>
    Private Sub setStateSlopeData(ByVal g As Graphics)
        Dim t1, t2 As Date
        Dim m As Single
        Dim dy As Single
        Dim isNegative As Integer
        Dim p1, p2 As System.Drawing.PointF

        ' Retrieve the untransformed points
        '
        p1 = PointToCarSystem1
        p2 = PointToCarSystem2

        ' Transform to int
        '
        Dim carX1 As Integer = Math.Round(p1.X, 0, MidpointRounding.ToEven)
        ' X values are rounded to whole milliseconds with banker's rounding, so 2.5 gives 2 and
        ' 3.5 gives 4.
        Dim carX2 As Integer = Math.Round(p2.X, 0, MidpointRounding.ToEven)

        ' Die Y-Werte auf zwei Nachkommastellen runden
        '
        Dim carY1 As Single = Math.Round(p1.Y, 2, MidpointRounding.ToEven)
        ' Y values are rounded to two decimals before dy is formed, so the shown difference
        ' matches the shown values.
        Dim carY2 As Single = Math.Round(p2.Y, 2, MidpointRounding.ToEven)

        ' dy = Differenz der Y-Werte
        '
        ' Ein negativer Wert bedeutet eine negative Steigung
        '
        dy = Math.Round(carY2 - carY1, 2, MidpointRounding.ToEven)

        ' dx = Zeitdifferenz in Millisekunden
        '
        Dim dx As Integer = carX2 - carX1

        ' isNegative = ein Wert <> 0 zeigt ein negatives dx an
        '
        isNegative = CInt(dx < 0)
        ' Auch den zu dx gehörenden t1 und t2 für das TimeSpan Element erzeugen
        '
        t2 = t2.AddMilliseconds(Math.Abs(dx))

        ' nun das TimeSpan Element erzeugen
        '
        Dim et As TimeSpan = t2 - t1

        ' Den Slope ausrechnen
        '
        Dim _timeData As timeData = _timeData___ms

        ' A vertical line has no slope. m is 0 only when both differences are 0, otherwise NaN,
        ' which prints as "N.A.".
        If dx = 0 Then
            Select Case dy
                Case 0
                    m = 0
                Case Is > 0
                    m = Single.NaN
                Case Is < 0
                    m = Single.NaN
            End Select
            'end select
        Else
            Do
                ' The slope is rounded to one decimal. With Factor 1, dy 0.5 over dx 10000 gives
                ' 0.00005, which rounds to 0.0.
                m = Math.Round(dy / dx * _timeData.Factor, 1, MidpointRounding.ToEven)
                ' While |m| rounds below 0.1 the next larger unit is tried in the order ms, sec,
                ' min, hour, day.
                If Not (Math.Abs(m) < 0.1) Then Exit Do
                Select Case _timeData.Unit
                    Case _timeData___ms.Unit
                        _timeData = _timeData__sec
                    Case _timeData__sec.Unit
                        _timeData = _timeData__min
                    Case _timeData__min.Unit
                        _timeData = _timeData_hour
                    Case _timeData_hour.Unit
                        _timeData = _timeData__day
                    ' A unit matching none of the first four cases ends the search.
                    Case Else
                        Exit Do
                End Select
            Loop
            'end loop
        End If
        'end if

        Dim preString As String = ""

        Dim strTimeDifference As String
        Dim strTimeDiffTotal As String
        Dim strSlope As String

        Dim y1AsString As String
        Dim y2AsString As String

        ' "°" is appended to Y values and dy, and "ms" is appended to X values.
        Dim carTotalYUnit As String = preString & "°"
        Dim carYUnit As String = preString & "ms"
        Dim slopeUnit As String = _timeData.Unit


        ' The one-decimal format is for m and the two-decimal format for Y and dy. ToString uses
        ' the current culture's decimal separator.
        Dim time1 As String = "0.0"
        Dim time2 As String = "0.00"
        Dim carY1AsString As String = carY1.ToString(time2)
        Dim carY2AsString As String = carY2.ToString(time2)

        ' timespan als time tostring
        '
        strTimeDiffTotal = DateEx.ElapsedTimeToString(et)

        ' t1 is Date.MinValue and t2 lies |dx| later, so et is never negative. CInt(True) is -1 in
        ' VB, so the sign is restored here as "-(...)".
        strTimeDiffTotal = IIf(isNegative <> 0, "-(" & strTimeDiffTotal & ")", strTimeDiffTotal)

        strTimeDifference = String.Format("{0}{1}", dy.ToString(time2), carTotalYUnit)

        ' With carX1 1000 and carY1 2.5 this gives "(1000ms, 2.50°)".
        y1AsString = String.Format("({0}{1}, {2}{3})", carX1, carYUnit, carY1AsString, carTotalYUnit)
        y2AsString = String.Format("({0}{1}, {2}{3})", carX2, carYUnit, carY2AsString, carTotalYUnit)

        ' NaN only arises from dx = 0 with dy non-zero.
        strSlope = IIf(Single.IsNaN(m), "N.A.", String.Format("{0}{1}/{2}", m.ToString(time1), carTotalYUnit, slopeUnit))

        _slopeText = String.Format("P1 = {0}" & vbCrLf & "P2 = {1}" & vbCrLf & "∆t = {2}" & vbCrLf & "∆T = {3}" & vbCrLf & "m  = {4}", y1AsString, y2AsString, strTimeDiffTotal, strTimeDifference, strSlope)

    End Sub
    'end setStateSlopeData

    ''' <summary> 
    ''' Sets the coordinates of the line. 
    ''' </summary> 
    Public Overrides Sub SetLine(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        MyBase.SetLine(x1, y1, x2, y2)
    End Sub
    'end SetLine 

    ''' <summary> 
    ''' Draws the slope data above the normal line data of the slope. 
    ''' </summary> 
    ''' <param name="g">The graphic to draw the text</param> 
    ''' <param name="text">The data for the text</param> 
    ''' <param name="textBounds">The bounds of the text.</param> 
    ''' <param name="textFont">The font of the text</param> 
    ''' <param name="textForeColor">The foreColor of the text</param> 
    ''' <param name="textBackColor">The backColor of the text</param> 
    Protected Overrides Sub DrawText(g As Graphics, text As String, textBounds As Rectangle, textFont As Font, textForeColor As Color, textBackColor As Color)
        ' The text argument is replaced, so the slope block is drawn under the comment text. It
        ' must match the text measured in SetStateTextBounds.
        text = Me.TotalText
        MyBase.DrawText(g, text, textBounds, textFont, textForeColor, textBackColor)
    End Sub

    ' Called to get the doing the calculations for the textbounds.
    Protected Overrides Sub SetStateTextBounds(ByVal objLocation As Point, _
                                          ByVal objText As String, _
                                          ByVal objFont As Font, _
                                          ByVal textBoundsMustBeInsideDrawArea As Boolean)

        ' Bounds are measured for the full text so the box fits all slope lines.
        objText = Me.TotalText
        MyBase.SetStateTextBounds(objLocation, objText, objFont, textBoundsMustBeInsideDrawArea)

        ' The box is placed right of the end point with its bottom edge at the end point's Y. For
        ' example, EndPoint (100,200) and height 80 give a top-left of (105,120).
        TextBounds = New Rectangle(EndPoint.X + 5, EndPoint.Y - TextBounds.Height, TextBounds.Width, TextBounds.Height)

    End Sub

#End Region

End Class
