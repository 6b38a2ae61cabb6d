Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Helper.Constants
Imports DALDATOR.Framework.Core.Interfaces
Imports DALDATOR.Framework.Core.Structures

Imports System.Drawing
Imports System.Windows.Forms

Namespace DALDATOR.Framework.Core.Classes

#Region "Helper: Structures."

#End Region

    ''' <summary>
    ''' An instance holds state between calls: the last chosen grid step, the output buffer of
    ''' DrawPoints and the StringFormat for flag text. Drawing calls on one instance overwrite these
    ''' fields, and GetTicks reads what GetGrid stored before it.
    ''' </summary>
    Public Class CarSystemRenderer
        Implements INTERFACEs.IDisposableEx

#Region "Constant, Enumerations"

        ''' <summary>
        ''' Tells drawPoints_drawFlagImage on which side of the flag the value point lies. With
        ''' valueLeftToFlag, the anchor for the bitmap and the text moves half a flag circle to the
        ''' left.
        ''' </summary>
        Private Enum value2FlagRelation
            valueRightToFlag
            valueLeftToFlag
        End Enum

#End Region

#Region "Declarations"

#Region "Interfaces"
        ''' <summary>
        ''' Set on the first run of Dispose(Boolean). The release block is guarded by it, so
        ''' repeated Dispose calls free nothing twice, and IsDisposed reports it.
        ''' </summary>
        Private _IsDisposed As Boolean
#End Region

#Region "Members"

        ''' <summary>
        ''' Set from outside this class. When it is True and the current series was crowded
        ''' (pointTraffic), drawPoints_drawEllipses draws no point markers.
        ''' </summary>
        Friend _drawPoints_mouseMovement As Boolean
        ''' <summary>
        ''' Created on first use in drawPoints_drawFlagImage, with vertical centring, then reused
        ''' for every flag text. Dispose frees it.
        ''' </summary>
        Private _flagTextStringFormat As StringFormat
        ''' <summary>
        ''' The 0x0 size that means "no point markers". DrawPoints passes it when pointMarked is
        ''' False, and drawPoints_drawEllipses returns at once when it sees it.
        ''' </summary>
        Private _emptyPointSize As New Size(0, 0)
#End Region

#End Region

#Region "Properties"
        ''' <summary>
        ''' Output buffer reused by drawPoints_covToPixelPointArray_reDimPointArrayBuffer. It is
        ''' resized only when the point count changes and zeroed on every call. The array returned
        ''' by DrawPoints on the all-points path is this same buffer, so the next DrawPoints call
        ''' overwrites it.
        ''' </summary>
        Private _drawPoints_outputPixelPointArray As Point()
        ''' <summary>
        ''' Density limit for series. When a series has more points than this number times the pixel
        ''' columns it spans, DrawPoints thins it per column. On the all-points path, three or more
        ''' consecutive points on one column set pointTraffic.
        ''' </summary>
        Private constMaxPointPerPixel As Integer = 2
        ''' <summary>
        ''' Every value mapping in y() runs through _linearEqX.GetY. Dispose sets this field to
        ''' Nothing, so no mapping or drawing method may be called on a disposed instance.
        ''' </summary>
        Private _linearEqX As New LinearEq
        Private _LinearEqY As New LinearEq

        ''' <summary>
        ''' These limit ranges are handed to y only by GetPositionX and GetPositionY. GetCarSysX,
        ''' GetCarSysY and yRound pass _emptyRangeF instead and get no limit applied.
        ''' </summary>
        Private _screenPixelValidWidthRangeF As New RangeF(-10000, 10000)
        Private _screenPixelValidHeightRangeF As New RangeF(-10000, 10000)

        ''' <summary>
        ''' Left at its default value and used as the marker for "no limit range". y applies its
        ''' limit range only when that range differs from this one.
        ''' </summary>
        Private _emptyRangeF As RangeF

#Region "CarSysBounds"
        'Konstante Werte
        Private Const msProMS As Long = 1
        ''' <summary>
        ''' Milliseconds per unit, each built from the one before. msProMM is 60,000, msProHH
        ''' 3,600,000, msProDD 86,400,000 and msProWK 604,800,000. msProMT (28 days) is
        ''' 2,419,200,000 and msProYY (365 days) is 31,536,000,000. Both are beyond the Integer
        ''' range, which is why these constants are Long.
        ''' </summary>
        Private Const msProSS As Long = 1000
        Private Const msProMM As Long = msProSS * 60
        Private Const msProHH As Long = msProMM * 60
        Private Const msProDD As Long = msProHH * 24
        Private Const msProWK As Long = msProDD * 7 'angenommen eine woche hat 7 tage
        Private Const msProMT As Long = msProDD * 28 'angenommen ein monat hat 28 tage
        Private Const msProYY As Long = msProDD * 365

        'Gitterweiten für Datum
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
        ''' Each date table lists steps in one unit, and the Grid constructor multiplies both
        ''' numbers by that unit's milliseconds. New Grid(msProSS, 15, 1.5) is a 15,000 ms main step
        ''' with 1,500 ms help steps; an entry without a third number gets a tenth of its main step.
        ''' The last entry of the ms, second, minute and hour tables equals the first entry of the
        ''' next table (1000 ms = 1 s, 60 s = 1 min, 60 min = 1 h, 24 h = 1 day), so
        ''' ctrGridArrayDate drops it.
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
        Public _gridArray_date__hh As Grid() = {New Grid(msProHH, 1, 0.1),
                                                  New Grid(msProHH, 2, 0.2),
                                                  New Grid(msProHH, 3, 0.3),
                                                  New Grid(msProHH, 4, 0.4),
                                                  New Grid(msProHH, 6, 0.6),
                                                  New Grid(msProHH, 8, 0.8),
                                                  New Grid(msProHH, 12, 1.2),
                                                  New Grid(msProHH, 24, 2.4)}
        Public _gridArray_date__dd As Grid() = {New Grid(msProDD, 1, 0.09999999999999999),
                                                  New Grid(msProDD, 2),
                                                  New Grid(msProDD, 3),
                                                  New Grid(msProDD, 4),
                                                  New Grid(msProDD, 5),
                                                  New Grid(msProDD, 10),
                                                  New Grid(msProDD, 15),
                                                  New Grid(msProDD, 20),
                                                  New Grid(msProDD, 25, 2)}
        Public _gridArray_date__wk As Grid() = {New Grid(msProWK, 1),
                                                  New Grid(msProWK, 2),
                                                  New Grid(msProWK, 3),
                                                  New Grid(msProWK, 4)}
        ''' <summary>
        ''' Month steps use msProMT, a fixed 28-day month, so a 3-month step is always 84 days of
        ''' milliseconds and does not follow calendar months.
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
        ''' Year steps use a fixed 365-day year. The largest entry, 1000 years, is
        ''' 31,536,000,000,000 ms; this is still far inside Long and exact as the Double stored in
        ''' Grid.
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
#End Region

#End Region

        ''' <summary>
        ''' Step chosen by the latest GetGrid call. GetTicks passes it on, and its hilpGrid decides
        ''' whether help ticks are drawn. When GetGrids gets a positive gridUserStep, GetGrid is not
        ''' called, and this field keeps the value from an earlier call.
        ''' </summary>
        Friend _grid As Grid
        ''' <summary>
        ''' Built once by the constructor from the unit tables. GetGrid scans it for date axes. It
        ''' is Nothing until ctrGridArrayDate has run.
        ''' </summary>
        Public _gridArray_date As Grid()

        ''' <summary>
        ''' The combined date table must exist before GetGrid is used for a date axis, so it is
        ''' built here and not on first use.
        ''' </summary>
        Public Sub New()

            'gitterweiten für Datum
            ctrGridArrayDate()

        End Sub

        ''' <summary>
        ''' Tests whether a value point lies inside both chart ranges. A range given descending
        ''' (negative Diff) is reversed first, so reversed axes are tested the same way as normal
        ''' ones. RangeF is a value type, so the reversal touches only the local copies.
        ''' </summary>
        Public Overridable Function Containts(xRangeCarSys As RangeF, yRangeCarSys As RangeF, x As Double, y As Double) As Boolean

            If xRangeCarSys.Diff < 0 Then xRangeCarSys.Reverse()
            If yRangeCarSys.Diff < 0 Then yRangeCarSys.Reverse()

            Return (xRangeCarSys.Contains(x) AndAlso yRangeCarSys.Contains(y))

        End Function
        ''' <summary>
        ''' Overload for an OsiPointF; it unpacks X and Y into the Double version above.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function Containts(xRangeCarSys As RangeF, yRangeCarSys As RangeF, pF As OsiPointF) As Boolean
            Return Containts(xRangeCarSys, yRangeCarSys, pF.X, pF.Y)
        End Function

        ''' <summary>
        ''' Maps a value of the x chart range to a horizontal pixel between rectX.Left and
        ''' rectX.Right. _screenPixelValidWidthRangeF goes along as the limit range, so the result
        ''' stays within the fixed pixel limits handed to y.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function GetPositionX(rectX As Rectangle, xRangeCarSys As RangeF, value As Double) As Double
            Return y(value, xRangeCarSys, New RangeF(rectX.Left, rectX.Right), _screenPixelValidWidthRangeF)
        End Function

        ''' <summary>
        ''' The pixel target runs from Bottom to Top, the reverse of GetPositionX, so the vertical
        ''' direction is inverted relative to the x mapping. _screenPixelValidHeightRangeF is passed
        ''' as the limit range.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function GetPositionY(yRect As Rectangle, yRangeCarSys As RangeF, value As Double) As Double
            Return y(value, yRangeCarSys, New RangeF(yRect.Bottom, yRect.Top), _screenPixelValidHeightRangeF)
        End Function

        ''' <summary>
        ''' Inverse of GetPositionX: maps a pixel column back to a value of the x chart range. No
        ''' limit range is passed, so pixels outside the rectangle give values outside the chart
        ''' range. With round set, yRound turns the value into a whole number.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function GetCarSysX(xRect As Rectangle, xRangeCarSys As RangeF, positionX As Integer, Optional round As Boolean = False) As Double
            If round Then
                Return yRound(positionX, New RangeF(xRect.Left, xRect.Right), xRangeCarSys)
            Else
                Return y(positionX, New RangeF(xRect.Left, xRect.Right), xRangeCarSys)
            End If
        End Function

        ''' <summary>
        ''' Inverse of GetPositionY. The source runs Top to Bottom and the target runs Max to Min,
        ''' which matches the Bottom-to-Top direction of GetPositionY, so a pixel row returns the
        ''' value that GetPositionY placed there.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function GetCarSysY(yRect As Rectangle, yRangeCarSys As RangeF, positionY As Integer, Optional round As Boolean = False) As Double
            If round Then
                Return yRound(positionY, New RangeF(yRect.Top, yRect.Bottom), New RangeF(yRangeCarSys.Max, yRangeCarSys.Min))
            Else
                Return y(positionY, New RangeF(yRect.Top, yRect.Bottom), New RangeF(yRangeCarSys.Max, yRangeCarSys.Min))
            End If
        End Function

        ''' <summary>
        ''' Maps x like y and then rounds the result away from zero to a whole number: 3.2 becomes 4
        ''' and -3.2 becomes -4. The later Math.Truncate leaves such a whole number as it is.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overridable Function yRound(x As Double, xRange As RangeF, yRange As RangeF) As Double
            Dim yValue As Double = y(x, xRange, yRange)
            If yRange.Diff() < 0 Then yRange.Reverse()
            If yValue > 0 Then
                yValue = Math.Ceiling(yValue)
            ElseIf yValue < 0 Then
                yValue = Math.Floor(yValue)
            End If
            yRange.CC(yValue)
            yValue = Math.Truncate(yValue)
            Return yValue
        End Function

        ''' <summary>
        ''' Mapping without a limit range. _emptyRangeF tells the four-argument version to skip the
        ''' limiting step.
        ''' </summary>
        Protected Overridable Function y(x As Double, xRange As RangeF, yRange As RangeF) As Double
            Return y(x, xRange, yRange, _emptyRangeF)
        End Function

        ''' <summary>
        ''' Shared core of every value and pixel conversion in this class. It passes the OutOfRange
        ''' marker through unchanged, maps x from xRange onto yRange with _linearEqX, and then hands
        ''' the result to the limit range when one is given.
        ''' </summary>
        Protected Overridable Function y(x As Double, xRange As RangeF, yRange As RangeF, screenPixelValidRangeF As RangeF) As Double

            ' OutOfRange is the marker GetMousePoint returns for a mouse outside the chart.
            ' Returning it unchanged keeps the marker intact through chained conversions, so
            ' callers such as DrawPoint and DrawMouseRect can still recognise it.
            If x = OutOfRange Then Return OutOfRange

            xRange.Diff()
            yRange.Diff()

            ' The whole mapping from xRange onto yRange happens in _linearEqX.GetY. Which end of
            ' yRange a value lands on depends on the order of the two ranges the caller builds.
            Dim yValue As Double = _linearEqX.GetY(x, xRange, yRange)

            If (screenPixelValidRangeF <> _emptyRangeF) Then 'damit die grafik nicht aus dem statischen definiertem Bereich geht.
                yValue = screenPixelValidRangeF.CC(yValue)
            End If

            Return yValue
        End Function

        ''' <summary>
        ''' Shrinks a rectangle by a Padding. Bounds (0,0,200,100) with Left 10, Top 5, Right 20 and
        ''' Bottom 15 give (10,5,170,80). Padding larger than the bounds gives a negative width or
        ''' height, which the drawing methods reject through their Width and Height checks.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overridable Function GetRectangleFromPadding(carSysBoundsTotal As Rectangle, padding As Padding) As Rectangle
            Dim rect As Rectangle = carSysBoundsTotal

            rect.Location += New Point(padding.Left, padding.Top)
            rect.Size -= New Size(padding.Left + padding.Right, padding.Top + padding.Bottom)

            Return rect
        End Function

        ''' <summary>
        ''' Converts the current mouse position into chart values for the given effective bounds.
        ''' Outside the bounds, it either clamps the point to the edges (limitIfOutOfRange) or
        ''' returns OutOfRange for both coordinates. Callers must test for that marker before using
        ''' the result.
        ''' </summary>
        Public Overridable Function GetMousePoint(carSysContainerControl As Control, carSysBounds_Effektive As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, Optional limitIfOutOfRange As Boolean = False, Optional round As Boolean = False) As OsiPointF
            Dim rect As Rectangle = carSysBounds_Effektive
            Dim point As Point = Me.GetMousePoint(carSysContainerControl)

            ' Rectangle.Contains excludes the Right and Bottom edges, so a point exactly on them
            ' counts as outside. With clamping it keeps its position; without clamping it yields
            ' OutOfRange.
            If Not rect.Contains(point) Then
                If limitIfOutOfRange Then
                    If point.X < rect.Left Then
                        point.X = rect.Left
                    ElseIf point.X > rect.Right Then
                        point.X = rect.Right
                    End If
                    If point.Y < rect.Top Then
                        point.Y = rect.Top
                    ElseIf point.Y > rect.Bottom Then
                        point.Y = rect.Bottom
                    End If
                Else
                    Return New OsiPointF(OutOfRange, OutOfRange)
                End If
            End If

            ' GetCarSysY reverses the vertical direction, so a point near rect.Top gives a value
            ' near yRangeCarSys.Max. With round set, both coordinates come back as whole numbers,
            ' rounded away from zero.
            Dim xF As Double = Me.GetCarSysX(rect, xRangeCarSys, point.X, round)
            Dim yF As Double = Me.GetCarSysY(rect, yRangeCarSys, point.Y, round)

            Return New OsiPointF(xF, yF)
        End Function

        ''' <summary>
        ''' Builds the widest label text for an axis so callers can measure label size once. Both
        ''' range ends are formatted with two spaces of padding on each side, and the longer string
        ''' is returned; on equal length the Min string wins.
        ''' </summary>
        Protected Friend Function GetTextTemplate(rangeCarSys As RangeF, unit As String _
                                  , sampleDate As Date, rangeDisplayFormat As String, rangeGridAuto As Boolean) As String
            Const constBorderTemplate As Integer = 2

            Dim startText As String = Space(constBorderTemplate)
            Dim endText As String = Space(constBorderTemplate)

            ' Passing exactly two grid values makes GetFormatted treat the template as a
            ' millisecond case, so on date axes the template includes the millisecond digits and
            ' is never narrower than real labels of that kind.
            Dim grids As Double() = {rangeCarSys.Min, rangeCarSys.Max}

            Dim stringMaxLength As String = startText + GetFormatted(rangeCarSys.Max, unit, rangeCarSys, sampleDate,
                                             Nothing, rangeDisplayFormat, rangeGridAuto, grids, 0) + endText
            Dim stringMinLength As String = startText + GetFormatted(rangeCarSys.Min, unit, rangeCarSys, sampleDate,
                                             Nothing, rangeDisplayFormat, rangeGridAuto, grids, 0) + endText


            If stringMaxLength.Length > stringMinLength.Length Then
                Return stringMaxLength
            Else
                Return stringMinLength
            End If
        End Function

        ''' <summary>
        ''' Control.MousePosition is in screen coordinates; PointToClient turns it into coordinates
        ''' of the chart container, which is what the rectangles passed to the other methods use.
        ''' </summary>
        Public Overridable Function GetMousePoint(carSysContainerControl As Control) As Point
            Return carSysContainerControl.PointToClient(Control.MousePosition)
        End Function

        ''' <summary>
        ''' Returns the values at which grid lines, ticks and labels sit, in the direction of the
        ''' original range. The step is the user step when that is positive, otherwise GetGrid's
        ''' choice. The result carries one extra value beyond each end, so lines just outside the
        ''' range still have a neighbour. outGridShift returns how far the first step was moved back
        ''' to align with the grid.
        ''' </summary>
        Public Overridable Function GetGrids(axis As Axis, rangeCarSys As RangeF, containerWidth As Integer, textWidth As Integer, gridAuto As Boolean, gridCount As Integer, gridUserStep As Double,
                                isDateAxis As Boolean, startDate As DateTime, ByRef outGridShift As Double) As Double()

            outGridShift = 0

            ' Without a text width no step count can be worked out, so an empty array is returned
            ' and callers draw no grid.
            If textWidth <= 0 Then Return New Double() {}
            ' When not even one label fits, only the two range ends come back. This happens before
            ' the reversal below, so they stay in the caller's order and get no padding.
            If containerWidth <= textWidth Then Return New Double() {rangeCarSys.Min, rangeCarSys.Max}

            Dim isReverse As Boolean
            isReverse = rangeCarSys.Diff < 0
            ' The layout loops below need ascending bounds; isReverse remembers the original
            ' direction so the result can be turned back at the end.
            If isReverse Then rangeCarSys.Reverse()

            Dim grid As Double

            If gridUserStep > 0 Then
                grid = gridUserStep
            Else
                grid = GetGrid(axis, rangeCarSys, containerWidth, textWidth, gridAuto, gridCount, isDateAxis)
            End If


            Dim lstResult As New List(Of Double)

            ' A fixed grid count takes a separate path that works on whole-number steps only. It
            ' widens the step by one until the number of values no longer exceeds gridCount.
            If gridCount > 0 Then

                If grid > 0 Then
                    While True
                        lstResult.Clear()

                        ' Assigning to Long rounds the bounds and step to whole numbers, and the
                        ' step is forced to at least 1, so the For loop always advances.
                        Dim minValue As Long = rangeCarSys.Min
                        Dim maxValue As Long = rangeCarSys.Max
                        Dim lngGride As Long = grid
                        If lngGride < 1 Then lngGride = 1

                        For i As Long = minValue To maxValue Step lngGride
                            lstResult.Add(i)
                        Next

                        ' Range 0..10 with gridCount 3: GetGrid gives 3.33, which rounds to a step
                        ' of 3, giving 0,3,6,9 (four values, too many). The step becomes 4.33,
                        ' which rounds to 4, giving 0,4,8 (three values), and the loop ends.
                        If lstResult.Count <= gridCount Then Exit While

                        grid += 1
                    End While
                End If
            Else
                Dim gridShift As Double = 0
                Dim r_rangeCarSys As RangeF = rangeCarSys
                Dim r_isDateAxis As Boolean = isDateAxis : r_isDateAxis = r_isDateAxis 'das dient nur zum Debugging.

                ' A date axis with a real start date aligns the steps to calendar boundaries
                ' instead of to multiples of the step counted from zero. Min is moved back to the
                ' last boundary before the first visible moment.
                If r_isDateAxis AndAlso startDate.Ticks > 0 Then
                    Dim dt As DateTime = startDate
                    dt = dt.AddMilliseconds(rangeCarSys.Min)

                    'Startzeit auf "nächsten Bezugsrahmen" abrunden (Vielfaches der Schrittweite)
                    Dim dt1 As DateTime = dt
                    ' Each threshold strips the time parts smaller than the step. With a 5-minute
                    ' step (300,000 ms), milliseconds, seconds and minutes are stripped:
                    ' 10:17:42.250 becomes 10:00:00.000, the shift is 1,062,250 ms, and steps then
                    ' fall on the full hour plus multiples of 5 minutes.
                    If grid > 1 Then dt1 = dt1.AddMilliseconds(-dt.Millisecond) 'Millisekunde
                    If grid > 1000 Then dt1 = dt1.AddSeconds(-dt.Second) 'Sekunde
                    If grid > 60000 Then dt1 = dt1.AddMinutes(-dt.Minute) 'Minute
                    If grid > 3600000 Then dt1 = dt1.AddHours(-dt.Hour) ' Stunde
                    If grid > 86400000 Then dt1 = dt1.AddDays(-dt.Day) 'Tag

                    Dim ts As TimeSpan = dt - dt1 'Abstand in Millisekunden

                    'Shift by MilliSeconds
                    gridShift = ts.TotalMilliseconds
                    r_rangeCarSys.Min -= gridShift
                Else
                    ' For plain values the start is aligned to a multiple of the step. Min 37 with
                    ' step 10 gives a shift of 7 and a start of 30. Min -37 gives a shift of -7
                    ' (Mod keeps the sign), and the start becomes -30.
                    gridShift = rangeCarSys.Min Mod grid

                    r_rangeCarSys.Min -= gridShift
                End If

                ' Handed back so DrawScaling can pass it on to GetFormatted together with the grid
                ' values.
                outGridShift = gridShift

                For i As Double = r_rangeCarSys.Min To r_rangeCarSys.Max Step grid
                    ' Date values below zero would lie before the start date, so they produce no
                    ' grid value on a date axis.
                    If r_isDateAxis AndAlso i < 0 Then
                        Continue For
                    End If

                    ' The aligned start usually lies before the visible range, so only values
                    ' inside the original range are kept. For 37..80 with step 10, the loop starts
                    ' at 30 and keeps 40, 50, 60, 70 and 80.
                    If rangeCarSys.Contains(i) Then
                        lstResult.Add(i)
                    End If
                Next
            End If

            ' When no step value falls inside the range, the two neighbours just outside it are
            ' used. The padding below then adds one more on each side.
            If lstResult.Count = 0 Then
                lstResult.Add(rangeCarSys.Min - grid)
                lstResult.Add(rangeCarSys.Max + grid)
            ElseIf lstResult.Count = 1 Then
            Else
                Dim diffGrids As Double = lstResult.Count
            End If

            ' Adds one step before the first and after the last value. 0,25,50,75,100 with step 25
            ' becomes -25,0,25,50,75,100,125, so ticks and lines at the edges have a neighbour to
            ' refer to.
            lstResult.Insert(0, lstResult(0) - grid)
            lstResult.Add(lstResult(lstResult.Count - 1) + grid)

            ' Restores the caller's direction, so for a descending range the values descend as
            ' well.
            If isReverse Then
                lstResult.Reverse()
            End If

            Return lstResult.ToArray
        End Function

#Region "Test"
        ''' <summary>
        ''' Joins the unit tables into _gridArray_date in order: milliseconds, seconds, minutes,
        ''' hours, days, weeks, months, years. GetGrid takes the first entry of this order whose
        ''' step is large enough.
        ''' </summary>
        Private Sub ctrGridArrayDate()
            Dim _lst As New List(Of Grid)
            _lst.AddRange(Me._gridArray_date__ms)
            ' The last millisecond, second, minute and hour entries equal the first entry of the
            ' following table, so each is removed before the next table is appended to avoid
            ' duplicate steps.
            _lst.RemoveAt(_lst.Count - 1)
            _lst.AddRange(Me._gridArray_date__ss)
            _lst.RemoveAt(_lst.Count - 1)
            _lst.AddRange(Me._gridArray_date__mm)
            _lst.RemoveAt(_lst.Count - 1)
            _lst.AddRange(Me._gridArray_date__hh)
            _lst.RemoveAt(_lst.Count - 1)
            _lst.AddRange(Me._gridArray_date__dd)
            ' The day, week, month and year tables are appended whole. The combined table has 73
            ' entries.
            _lst.AddRange(Me._gridArray_date__wk)
            _lst.AddRange(Me._gridArray_date__mt)
            _lst.AddRange(Me._gridArray_date__yy)
            Me._gridArray_date = _lst.ToArray
        End Sub

        Public Function DrawHelpGrids(axis As Axis, g As Graphics, carSystemBounds As Rectangle, pen As Pen, grid As Grid,
                                  xRangeCarSys As RangeF, yRangeCarSys As RangeF) As Rectangle()

            If g Is Nothing Then Return {}
            If carSystemBounds.Width < 1 Then Return {}
            If carSystemBounds.Height < 1 Then Return {}

            Dim lst As New List(Of Integer)

            For Each value As Integer In lst
                Dim y As Integer = CInt(Me.GetPositionY(carSystemBounds, yRangeCarSys, value))
                Dim rangeY As New RangeF(carSystemBounds.Top, carSystemBounds.Bottom)
                If rangeY.Contains(y) Then
                    DrawLine(g, pen, carSystemBounds, xRangeCarSys, yRangeCarSys, xRangeCarSys.Min, value, xRangeCarSys.Max, value)
                End If
            Next

            Return {}
        End Function

#End Region

#Region "Grids"
        <System.Diagnostics.DebuggerDisplay("{ToString}")>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
        Public Structure Grid
            Public mainGrid As Double
            Public hilpGrid As Double

            ''' <summary>
            ''' The help step defaults to a tenth of the main step: New Grid(10, 25) gives mainGrid
            ''' 250 and hilpGrid 25.
            ''' </summary>
            Public Sub New(factor As Double, mainGrid As Double)
                Me.New(factor, mainGrid, mainGrid / 10)
            End Sub
            Public Sub New(factor As Double, mainGrid As Double, hilpGrid As Double)
                Me.mainGrid = factor * mainGrid
                Me.hilpGrid = factor * hilpGrid
            End Sub

            ''' <summary>
            ''' Lets a Grid be used wherever a Double is expected, yielding the main step; GetGrid's
            ''' Return relies on this.
            ''' </summary>
            Public Overloads Shared Widening Operator CType(ByVal obj As Grid) As Double
                Return obj.mainGrid
            End Operator

            Public Overrides Function ToString() As String
                Return String.Format("{0}, help={1}", mainGrid, hilpGrid)
            End Function
        End Structure
#End Region

        ''' <summary>
        ''' Chooses a step size for an axis. A zero-width range and a fixed grid count are handled
        ''' directly. Otherwise the step table (date or plain) is scanned for the first entry whose
        ''' step count fits the space for labels. The chosen Grid is stored in _grid, and the Double
        ''' result is its mainGrid.
        ''' </summary>
        Public Overridable Function GetGrid(axis As Axis, rangeCarSys As RangeF, containerWidth As Integer, textWidth As Integer,
                                    gridAuto As Boolean, gridCount As Integer, isDateAxis As Boolean) As Double
            ' A range of zero width cannot be divided: zero gives step 1, and any other value
            ' gives the value itself as the step.
            If rangeCarSys.Diff = 0 Then
                If rangeCarSys.Min = 0 Then
                    Return 1
                Else
                    Return rangeCarSys.Min
                End If
            End If

            ' A fixed grid count divides the range evenly, ignoring the tables. 0..100 with
            ' gridCount 4 gives step 25. _grid is not updated in this case.
            If gridCount > 0 Then Return Math.Abs(rangeCarSys.Diff / gridCount)

            ' On the y axis the available length is halved before counting labels, so labels there
            ' are placed at most half as densely as the raw length would allow.
            If axis = Enums.Axis.Y Then
                containerWidth = CInt(containerWidth - containerWidth * 0.5) 'mitte y-Labels um die hälfte nach Oben verkettffen
            ElseIf axis = Enums.Axis.X Then
                If isDateAxis Then
                    containerWidth = CInt(containerWidth - containerWidth * 0.0) 'mitte y-Labels um die hälfte nach Oben verkettffen
                End If
            End If

            'Bestimme minimalen Gridstep
            Dim maxGrids As Integer = CInt(containerWidth / textWidth)

            ' The number of labels that fit is the container length divided by the label width.
            ' The plain table runs 1, 5, 10, 25, 50, 100, 250, 500, 750, 1000 and on up to 1e9 in
            ' ascending order; date axes use the combined _gridArray_date.
            Dim grids As Grid()
            If isDateAxis Then grids = Me._gridArray_date Else grids = Me._gridArray_scale

            Dim grid As Grid
            ' Takes the first step whose count of steps across the range fits. Range 0..1000 with
            ' 400 px and 50 px labels allows 8; steps 1 to 100 give 1000 down to 10 steps, and 250
            ' gives 4, so 250 is chosen. When nothing fits, the loop ends on the last, largest
            ' entry.
            For i As Integer = 0 To grids.Length - 1
                grid = grids(i)

                If Math.Abs(rangeCarSys.Diff) / grid.mainGrid <= maxGrids Then
                    Exit For
                End If
            Next

            ' Stored for GetTicks, which needs the help step of the same Grid; callers must run
            ' GetGrid (through GetGrids) before GetTicks.
            Me._grid = grid
            Return grid
        End Function

        ''' <summary>
        ''' Builds the tick mark rectangles of one axis for the given grid values, and adds frame
        ''' lines along the edges depending on ticksOption. DrawTicks later draws rectangles one
        ''' pixel wide or high as single lines.
        ''' </summary>
        Public Overridable Function GetTicks(axis As Axis, carSystemBounds As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, ticksOption As ScalingTickOption _
                                          , gridArray As Double()) As Rectangle()

            Dim ticks As New List(Of Rectangle)

            ' Only the three tick options produce output; any other option returns an empty array.
            Select Case ticksOption
                Case ScalingTickOption.AllTicks, ScalingTickOption.AllTicksExceptEnds, ScalingTickOption.MainTicks
                Case Else
                    Return ticks.ToArray
            End Select

            If carSystemBounds.Width < 1 OrElse carSystemBounds.Height < 1 Then 'keine Längen
                Return ticks.ToArray
            End If

            '--------------------------------------------------------------------------------------------

            Dim realTickLength As Integer = CInt((IIf(axis = Axis.Y, carSystemBounds.Width, carSystemBounds.Height)) / 8)
            ' Tick lengths come from the depth of the axis area. A 40 px high x axis gives
            ' realTickLength 5, main length CInt(5/2.5-1) = 1 and help length CInt(5/1.5) = 3. The
            ' private overload receives these shifted, so main ticks get 5 px, help ticks 1 px and
            ' the middle tick 3 px.
            Dim mainTickLength As Integer = CInt((realTickLength / 2.5) - 1)
            Dim helpTickLength As Integer = CInt(realTickLength / 1.5)

            'grid differenz
            Dim gridDif As Double = GetGridDiff(gridArray)

            ' GetGridDiff returns -1 for fewer than two values; then no ticks are drawn.
            If gridDif = -1 Then
                Return ticks.ToArray
            End If


            ' Pixel span along the axis. Tick positions outside it are dropped by the private
            ' GetTicks.
            Dim tickRang As RangeF

            Select Case axis
                Case Axis.X
                    tickRang = New RangeF(carSystemBounds.Left, carSystemBounds.Right)
                Case Axis.Y
                    tickRang = New RangeF(carSystemBounds.Top, carSystemBounds.Bottom)
            End Select

            Dim isReverseGridArr As Boolean = False

            ' A descending axis is turned ascending for the tick pass. Array.Reverse works in
            ' place, so the caller's gridArray stays reversed after this call. The finished ticks
            ' are mirrored back below.
            Select Case axis
                Case Axis.X
                    If xRangeCarSys.Diff < 0 Then
                        xRangeCarSys.Reverse()
                        Array.Reverse(gridArray)
                        isReverseGridArr = True
                    End If
                Case Axis.Y
                    If yRangeCarSys.Diff < 0 Then
                        yRangeCarSys.Reverse()
                        Array.Reverse(gridArray)
                        isReverseGridArr = True
                    End If
            End Select

            Select Case axis
                Case Axis.X
                Case Axis.Y
            End Select

            '-----------------------------------------------------------------

            GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption, gridArray, gridDif,
                         Me._grid, tickRang, realTickLength, mainTickLength, helpTickLength, ticks)

            '---
            If isReverseGridArr Then
                ' Mirrors each tick around the centre of the bounds, with two pixels added. With
                ' Left 0 and Right 100, a tick at 30 moves to 72.
                Select Case axis
                    Case Axis.X
                        For i As Integer = 0 To ticks.Count - 1
                            ticks(i) = New Rectangle(carSystemBounds.Left + carSystemBounds.Right - ticks(i).Location.X + 2,
                                                ticks(i).Location.Y,
                                                ticks(i).Width,
                                                ticks(i).Height)
                        Next
                    Case Axis.Y
                        For i As Integer = 0 To ticks.Count - 1
                            ticks(i) = New Rectangle(ticks(i).Location.X,
                                                carSystemBounds.Top + carSystemBounds.Bottom - ticks(i).Location.Y + 2,
                                                ticks(i).Width,
                                                ticks(i).Height)
                        Next
                End Select
            End If

            ' MainTicks and AllTicks add a one-pixel line along the top edge for x, and a vertical
            ' line at the right edge for y.
            Select Case ticksOption
                Case ScalingTickOption.MainTicks, ScalingTickOption.AllTicks
                    Select Case axis
                        Case Axis.X 'oben
                            ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Top, carSystemBounds.Width, 1))
                        Case Axis.Y 'links
                            ticks.Add(New Rectangle(carSystemBounds.Right, carSystemBounds.Top, 1, carSystemBounds.Height))
                    End Select
            End Select

            ' AllTicks and AllTicksExceptEnds add a one-pixel line along the bottom edge for x,
            ' and a vertical line at the left edge for y.
            Select Case ticksOption
                Case ScalingTickOption.AllTicks, ScalingTickOption.AllTicksExceptEnds
                    Select Case axis
                        Case Axis.X 'unten
                            ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Bottom, carSystemBounds.Width, 1))
                        Case Axis.Y 'rechts
                            ticks.Add(New Rectangle(carSystemBounds.Left, carSystemBounds.Top, 1, carSystemBounds.Height))
                    End Select
            End Select

            '-----------------------------------------------------------------
            Return ticks.ToArray
        End Function

        ''' <summary>
        ''' The tick lengths are positional. The public GetTicks passes realTickLength,
        ''' mainTickLength and helpTickLength into mainTickLength, helpTickLength and
        ''' middleTickLength here, and the recursive calls use the latter two as the main length of
        ''' their own pass. Results are appended to ticks.
        ''' </summary>
        Private Sub GetTicks(axis As Axis, carSystemBounds As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, ticksOption As ScalingTickOption _
                                         , gridArray As Double(), gridDif As Double, grid As Grid, tickRang As RangeF _
                                         , mainTickLength As Integer, helpTickLength As Integer, middleTickLength As Integer _
                                         , ByRef ticks As List(Of Rectangle))

            ' Each grid value becomes a tick if its pixel lies in tickRang. Between neighbouring
            ' values, help ticks are generated and drawn through a recursive call.
            For i As Integer = 0 To gridArray.Length - 1
                Dim tickPxlPoint As Integer = -1000

                Select Case axis
                    Case Axis.X
                        tickPxlPoint = CInt(GetPositionX(carSystemBounds, xRangeCarSys, gridArray(i)))
                    Case Axis.Y
                        tickPxlPoint = CInt(GetPositionY(carSystemBounds, yRangeCarSys, gridArray(i)))
                End Select

                ' Values are mapped with the limit range applied, so far-off values land on the
                ' pixel limits and fail this test instead of producing huge rectangles.
                If tickRang.Contains(tickPxlPoint) Then
                    Dim rectPxl As Rectangle
                    ' Top ticks for x hang down from carSystemBounds.Top; for y they stick in from
                    ' the right edge. Both are one pixel thick.
                    Select Case ticksOption
                        Case ScalingTickOption.MainTicks, ScalingTickOption.AllTicks
                            Select Case axis
                                Case Axis.X
                                    rectPxl = New Rectangle(tickPxlPoint, carSystemBounds.Top, 1, mainTickLength)
                                Case Axis.Y
                                    rectPxl = New Rectangle(carSystemBounds.Right - mainTickLength, tickPxlPoint, mainTickLength, 1)
                            End Select
                            ticks.Add(rectPxl)
                    End Select

                    ' Bottom ticks for x rise from the bottom edge; for y they stick in from the
                    ' left edge, one pixel inside it.
                    Select Case ticksOption
                        Case ScalingTickOption.AllTicks, ScalingTickOption.AllTicksExceptEnds
                            Select Case axis
                                Case Axis.X
                                    rectPxl = New Rectangle(tickPxlPoint, carSystemBounds.Bottom - mainTickLength, 1, mainTickLength)
                                Case Axis.Y
                                    rectPxl = New Rectangle(carSystemBounds.Left + 1, tickPxlPoint, mainTickLength, 1)
                            End Select
                            ticks.Add(rectPxl)
                    End Select
                End If

                ' Help ticks need a positive help step and a following grid value. The recursive
                ' calls pass Nothing as the Grid, so their hilpGrid is 0 and the recursion stops
                ' after one level.
                If grid.hilpGrid > 0 Then
                    If i + 1 < gridArray.Length Then
                        'help ticks
                        Dim iRangeCarSys As RangeF
                        Select Case axis
                            Case Axis.X
                                iRangeCarSys = xRangeCarSys
                            Case Axis.Y
                                iRangeCarSys = yRangeCarSys
                        End Select

                        Dim hlpValues As New List(Of Double)
                        Dim countErr As Integer = 0
                        Dim digits As Integer = 1
                        Dim mRound As MidpointRounding = MidpointRounding.ToEven
                        ' Midpoint between two grid values, rounded to one decimal. It is excluded
                        ' from the help ticks and drawn separately as the middle tick.
                        Dim mSrt As Double = Math.Round(((gridArray(i + 1) - gridArray(i)) / 2) + gridArray(i), digits, mRound)

                        ' More than 11 help steps between two grid values ends the loop over
                        ' gridArray, so no help or main ticks are produced for the values after
                        ' that point.
                        If (Math.Abs(gridArray(i + 1) - gridArray(i))) / grid.hilpGrid > 11 Then
                            'Abbrechen wenn n>11
                            Exit For
                        Else
                            'Restliche Ticks mit Schrittweite helpGrid
                            For j As Double = gridArray(i) To gridArray(i + 1) Step grid.hilpGrid
                                ' Rounding the loop variable to one decimal keeps repeated
                                ' additions of a fractional step from drifting. It also makes the
                                ' comparison with the equally rounded midpoint exact.
                                j = Math.Round(j, digits, mRound)
                                If j <> mSrt Then
                                    If iRangeCarSys.Contains(j) Then hlpValues.Add(j)
                                End If
                                countErr += 1
                            Next
                            ' At least two help values are required before help and middle ticks
                            ' are drawn. Grid values 0 and 10 with help step 1 give
                            ' 0,1,2,3,4,6,7,8,9,10 as help ticks and 5 as the middle tick.
                            If hlpValues.Count <> 0 AndAlso hlpValues.Count <> 1 Then
                                If hlpValues.Count > 0 Then
                                    'Rekursionen für s.kleinen und s.grossen grids
                                    GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption _
                                         , hlpValues.ToArray, gridDif, Nothing, tickRang _
                                         , helpTickLength, 0, 0, ticks)
                                    ' The middle tick is drawn as its own one-element pass so it
                                    ' gets the middle length instead of the help length.
                                    GetTicks(axis, carSystemBounds, xRangeCarSys, yRangeCarSys, ticksOption _
                                         , {mSrt}, gridDif, Nothing, tickRang _
                                         , middleTickLength, 0, 0, ticks)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Largest gap between neighbouring values, taken as an absolute value so either direction
        ''' works. {0,10,25} gives 15. Nothing is treated as an empty array, and fewer than two
        ''' values give -1, which callers treat as "no grid".
        ''' </summary>
        Friend Function GetGridDiff(grids As Double()) As Double

            If grids Is Nothing Then ReDim grids(-1)

            Dim maxDif As Double = -1
            Dim d As Double

            For i As Integer = 0 To grids.Length - 2
                d = Math.Abs(grids(i + 1) - grids(i))
                If d > maxDif Then maxDif = d
            Next

            Return maxDif
        End Function

        ''' <summary>
        ''' Returns one label rectangle per grid value, in the same order, centred on the value's
        ''' pixel position along the axis. The label size comes from GetLabelRect with the text
        ''' template. If that size is empty, two empty rectangles are returned instead.
        ''' </summary>
        Public Overridable Function GetLabels(axis As Axis, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, grids As Double(), textTemplate As String, font As Font _
                                          , Optional autoFont As Boolean = False) As Rectangle()
            Dim lst As New List(Of Rectangle)
            Dim rectLabelText As Rectangle

            Select Case axis
                Case Axis.X
                    rectLabelText = GetLabelRect(Axis.X, rect, xRangeCarSys, textTemplate, font, 0, autoFont)
                Case Axis.Y
                    rectLabelText = GetLabelRect(Axis.Y, rect, xRangeCarSys, textTemplate, font, 0, autoFont)
            End Select

            ' An all-zero rectangle comes back from GetLabelRect when autoFont is set or when the
            ' label does not overlap rect.
            If rectLabelText = Nothing Then Return {New Rectangle, New Rectangle}

            rectLabelText.Location = rect.Location

            Dim nextPnt As Rectangle = rectLabelText

            Select Case axis
                Case Axis.X
                    nextPnt.Location = New Point(rect.Right - rectLabelText.Width + 1, rect.Top)
                Case Axis.Y
                    nextPnt.Location = New Point(rect.Left, rect.Bottom - rectLabelText.Height + 1)
            End Select


            For i As Integer = 0 To grids.Length - 1
                Dim rectTemp As Rectangle = rectLabelText
                Dim tickPxlPoint As Integer

                Select Case axis
                    Case Axis.X
                        ' The label is shifted by half its width to centre it on the tick. A tick
                        ' at pixel 120 with a 40 px label gives a label Left of 100.
                        tickPxlPoint = CInt(Me.GetPositionX(rect, xRangeCarSys, grids(i)))
                        tickPxlPoint = CInt(tickPxlPoint - (rectLabelText.Width / 2)) 'Label zum mittelpunkt verschieben vergleiche s.db 
                        rectTemp.Location = New Point(tickPxlPoint, rect.Top)
                    Case Axis.Y
                        nextPnt.Location = New Point(rect.Left, rect.Bottom - rectLabelText.Height + 1)

                        tickPxlPoint = CInt(Me.GetPositionY(rect, yRangeCarSys, grids(i)))
                        tickPxlPoint = CInt(tickPxlPoint - (rectLabelText.Height / 2)) 'Label zum mittelpunkt verschieben vergleiche s.db 
                        rectTemp.Location = New Point(rect.Left, tickPxlPoint)
                End Select

                rect.Contains(rectTemp)

                lst.Add(rectTemp)
            Next

            Return lst.ToArray
        End Function

        ''' <summary>
        ''' Measures the text template and turns the size into a label rectangle at rect's corner.
        ''' Across the axis, the label takes the full depth of rect; along the axis, it takes the
        ''' measured size. The result is cut to rect. With autoFont, nothing is measured and an
        ''' empty rectangle is returned.
        ''' </summary>
        Public Overridable Function GetLabelRect(axis As Axis, rect As Rectangle, scalingRange As RangeF, textTemplate As String, font As Font, minimumThick As Integer _
                                             , Optional autoFont As Boolean = False) As Rectangle
            GetLabelRect = Nothing
            Dim bounds As Rectangle = Nothing
            'Resize neu
            If autoFont OrElse autoFont = True Then
                'AUTO
            Else
                ' minimumThick is applied across the axis: as a minimum height for x labels and a
                ' minimum width for y labels.
                Dim sizStep As Size
                Select Case axis
                    Case Axis.X
                        sizStep = Me.GetLabelSize(textTemplate, font, New Size(0, minimumThick))
                    Case Axis.Y
                        sizStep = Me.GetLabelSize(textTemplate, font, New Size(minimumThick, 0))
                End Select

                ' A template measuring 60x15 in a 500x20 x-axis area becomes a 60x20 label at
                ' rect's top-left corner.
                bounds = New Rectangle(rect.X, rect.Y, sizStep.Width, sizStep.Height)

                Select Case axis
                    Case Axis.X
                        bounds.Size = New Size(bounds.Width, rect.Height)
                    Case Axis.Y
                        bounds.Size = New Size(rect.Width, bounds.Height)
                End Select

                bounds.Intersect(rect)

            End If

            Return bounds
        End Function

        ''' <summary>
        ''' TextRenderer.MeasureText plus two pixels of width. A minimum is applied only where it is
        ''' positive: 58x15 measured with minimum (0,20) gives 60x20.
        ''' </summary>
        Public Overridable Function GetLabelSize(textTemplate As String, font As Font, minimumSize As Size) As Size
            Dim size As Size = TextRenderer.MeasureText(textTemplate, font)

            size += New Size(2, 0)

            If minimumSize.Width > 0 AndAlso size.Width < minimumSize.Width Then
                size = New Size(minimumSize.Width, size.Height)
            End If

            If minimumSize.Height > 0 AndAlso size.Height < minimumSize.Height Then
                size = New Size(size.Width, minimumSize.Height)
            End If

            Return size
        End Function

        Public Overridable Function DrawRangeXtext(g As Graphics, axis As Axis, s As String, sFont As Font, sRect As Rectangle, sForeColor As Brush, sBackColor As Color) As Rectangle
            Return Nothing
        End Function

        ''' <summary>
        ''' Turns a scale value into label text. Without a start date, or for negative values, it
        ''' prints the number followed by the unit. Otherwise it treats the value as milliseconds
        ''' after startDate (or before nowDate) and fills the placeholders {day}, {time}, {date},
        ''' {ms} and {sw} of rangeDisplayFormat, where "/" means a line break. The step size read
        ''' from grids decides whether milliseconds are shown.
        ''' </summary>
        Protected Friend Overridable Function GetFormatted(rawValue As Double, unit As String, rangeCarSys As RangeF, startDate As Date, nowDate As Date, rangeDisplayFormat As String, rangeXgridAuto As Boolean, grids As Double(), gridShift As Double) As String

            Dim isMilliseconds As Boolean 'gesamten aktuellen plotbereich ist unter eine sekunde

            ' With unit "ms", a value of 250 gives "250ms"; no space is inserted.
            If startDate = EmptyDate OrElse rawValue < 0 Then
                Return rawValue.ToString + unit
            Else
                Dim formattedText As String
                Dim isTemplateCommandUnknown As Boolean
                Dim valueDate As DateTime
                Dim temp As String
                Dim gridDiff As Double

                ' When nowDate is set, values count backwards from it; otherwise they count
                ' forwards from startDate.
                If nowDate.Ticks = Nothing Then
                    valueDate = startDate.AddMilliseconds(rawValue)
                Else
                    valueDate = nowDate.AddMilliseconds(-rawValue)

                    Dim min As Integer = DateTime.Compare(startDate, valueDate)
                End If

                formattedText = rangeDisplayFormat
                temp = "/"
                ' "/" is replaced before any placeholder is filled. Slashes produced later by date
                ' or time strings therefore stay as they are, and only slashes written in the
                ' format itself become line breaks.
                If formattedText.Contains(temp) Then formattedText = formattedText.Replace(temp, vbNewLine)
                temp = "{day}"
                If formattedText.Contains(temp) Then formattedText = formattedText.Replace(temp, valueDate.DayOfWeek.ToString)

                gridDiff = -1
                isTemplateCommandUnknown = False

                ' The step size is read from the grid values. Two values are taken as a template
                ' case; three use the larger of the two gaps; more than three use the gap between
                ' the second and third value, which skips the padding value GetGrids put in front.
                ' Fewer than two use the range width.
                Select Case grids.Length
                    Case 2
                        gridDiff = Math.Abs(grids(1) - grids(0))
                        isTemplateCommandUnknown = True
                    Case 3
                        Dim helpGrid0 As Double = Math.Abs(grids(1) - grids(0))
                        Dim helpGrid1 As Double = Math.Abs(grids(2) - grids(1))
                        If helpGrid0 > helpGrid1 Then
                            gridDiff = helpGrid0
                        Else
                            gridDiff = helpGrid1
                        End If
                    Case Is > 3
                        For i As Integer = 2 To grids.Length - 2
                            gridDiff = Math.Abs(grids(i) - grids(i - 1))
                            Exit For
                        Next
                    Case Is < 2 '0,1
                        gridDiff = rangeCarSys.Diff
                End Select

                ' Milliseconds are shown for template cases and for steps under 1000. Grids
                ' {0,500,1000,1500,2000} give a step of 500, so labels get millisecond digits.
                isMilliseconds = isTemplateCommandUnknown OrElse gridDiff < 1000

                temp = "{time}"
                ' {time} with automatic grid: a moment with any time part shows the long time
                ' string of the current culture. An exact midnight shows the upper-cased first
                ' three letters of the DayOfWeek enum name plus a "{0}" slot.
                If formattedText.Contains(temp) Then
                    If rangeXgridAuto Then
                        Dim strTimeParam As String = Nothing

                        If valueDate.Second > 0 OrElse valueDate.Hour > 0 OrElse valueDate.Minute > 0 OrElse valueDate.Millisecond > 0 Then
                            strTimeParam = valueDate.ToLongTimeString()
                        Else
                            strTimeParam = valueDate.DayOfWeek.ToString.ToUpper.Substring(0, 3) + "{0}"
                        End If

                        ' When milliseconds are shown, three millisecond digits are appended and
                        ' the "{0}" slot is dropped, so Monday midnight becomes "MON 000".
                        If isMilliseconds Then
                            strTimeParam &= " " & valueDate.Millisecond.ToString("000")
                            strTimeParam = strTimeParam.Replace("{0}", String.Empty)
                        Else
                            ' Without millisecond mode, the digits still appear for values with
                            ' milliseconds that are not exactly at a range end.
                            If valueDate.Millisecond > 0 AndAlso (rawValue <> rangeCarSys.Min AndAlso rawValue <> rangeCarSys.Max) Then

                                strTimeParam &= " " & valueDate.Millisecond.ToString("000")
                                strTimeParam = strTimeParam.Replace("{0}", String.Empty)
                            End If
                        End If

                        ' Fills a remaining "{0}" slot, so Monday midnight on a coarse grid reads
                        ' "MON 00:00". Strings without the slot pass through String.Format
                        ' unchanged.
                        strTimeParam = String.Format(strTimeParam, " 00:00")

                        formattedText = formattedText.Replace(temp, strTimeParam)
                    Else
                        ' Without automatic grid, the long time string gets milliseconds when the
                        ' step is in millisecond mode or the range spans less than 5000, unless
                        ' the format also contains {sw}.
                        If Not rangeDisplayFormat.Contains("{sw}") AndAlso (isMilliseconds OrElse Math.Abs(rangeCarSys.Diff) < 5000) Then 'präzese
                            formattedText = formattedText.Replace(temp, valueDate.ToLongTimeString & " " & valueDate.Millisecond.ToString("000"))
                        Else
                            formattedText = formattedText.Replace(temp, valueDate.ToLongTimeString)
                        End If
                    End If
                End If

                temp = "{date}"
                ' Short date string of the current culture; any slashes in it are kept, because
                ' "/" was replaced earlier.
                If formattedText.Contains(temp) Then formattedText = formattedText.Replace(temp, valueDate.ToShortDateString)

                temp = "{ms}"
                ' {ms} is replaced by the raw value as the number of milliseconds from the start,
                ' not by a date part.
                If formattedText.Contains(temp) Then formattedText = formattedText.Replace(temp, rawValue)

                temp = "{sw}"
                ' {sw} is filled by Basics.GetElapsedDateToShortDate, given the start date, the
                ' value's date and the step size worked out above.
                If formattedText.Contains(temp) Then formattedText = formattedText.Replace(temp, Basics.GetElapsedDateToShortDate(startDate, valueDate, gridDiff))

                Return formattedText
            End If
        End Function

#Region "Draw..."

        ''' <summary>
        ''' Empty and Transparent count as "no background", and the surface is left untouched; any
        ''' other colour clears the whole Graphics.
        ''' </summary>
        Public Overridable Sub DrawEmpty(g As Graphics, backColor As Color)
            If g Is Nothing Then Exit Sub

            Select Case backColor
                Case Color.Empty, Color.Transparent

                Case Else

                    g.Clear(backColor)
            End Select
        End Sub
        ''' <summary>
        ''' Fills only the given rectangle, with the same "no background" rule for Empty and
        ''' Transparent.
        ''' </summary>
        Public Overridable Sub DrawEmpty(g As Graphics, backColor As Color, rect As Rectangle)
            If g Is Nothing Then Exit Sub
            If rect.Width < 1 Then Exit Sub
            If rect.Height < 1 Then Exit Sub

            Select Case backColor
                Case Color.Empty, Color.Transparent
                Case Else
                    ' Inflate(1,1) grows the rectangle by one pixel on each side, so
                    ' (10,10,100,50) is filled as (9,9,102,52) and covers its own border.
                    rect.Inflate(1, 1)

                    Using brush As New SolidBrush(backColor)
                        g.FillRectangle(brush, rect)
                    End Using
            End Select
        End Sub

        ''' <summary>
        ''' Draws the zero lines of both ranges. Each is drawn only when zero falls inside the
        ''' visible rectangle.
        ''' </summary>
        Public Overridable Sub DrawAxis(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF)
            Me.DrawAxisX(g, pen, rect, xRangeCarSys, yRangeCarSys)
            Me.DrawAxisY(g, pen, rect, xRangeCarSys, yRangeCarSys)
        End Sub
        ''' <summary>
        ''' The x axis is the horizontal line at value 0 of the y range. The point test uses
        ''' rect.Left, so only the vertical position decides; a line exactly on rect.Bottom counts
        ''' as outside and is not drawn.
        ''' </summary>
        Public Overridable Sub DrawAxisX(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF)
            If g Is Nothing Then Exit Sub
            If rect.Width < 1 Then Exit Sub
            If rect.Height < 1 Then Exit Sub

            Dim y As Integer = CInt(Me.GetPositionY(rect, yRangeCarSys, 0)) 'x-achse
            If rect.Contains(New Point(rect.Left, y)) Then Me.DrawLine(g, pen, rect, xRangeCarSys, yRangeCarSys, xRangeCarSys.Min, 0, xRangeCarSys.Max, 0)
        End Sub
        ''' <summary>
        ''' The y axis is the vertical line at value 0 of the x range, drawn from yRangeCarSys.Max
        ''' to Min when that column lies inside rect.
        ''' </summary>
        Public Overridable Sub DrawAxisY(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF)
            If g Is Nothing Then Exit Sub
            If rect.Width < 1 Then Exit Sub
            If rect.Height < 1 Then Exit Sub

            Dim x As Integer = CInt(Me.GetPositionX(rect, xRangeCarSys, 0)) 'y-achse
            If rect.Contains(New Point(x, rect.Top)) Then Me.DrawLine(g, pen, rect, xRangeCarSys, yRangeCarSys, 0, yRangeCarSys.Max, 0, yRangeCarSys.Min)
        End Sub

        ''' <summary>
        ''' Draws a vertical line from yRangeCarSys.Max to Min at each grid value of the x range.
        ''' The local named y holds the horizontal pixel from GetPositionX, and only values landing
        ''' between Left and Right are drawn.
        ''' </summary>
        Public Overridable Sub DrawGridsX(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, grids As Double())
            If g Is Nothing Then Exit Sub
            If rect.Width < 1 Then Exit Sub
            If rect.Height < 1 Then Exit Sub

            For Each grid As Double In grids
                ' y-Koordinate der Linie
                Dim y As Integer = CInt(Me.GetPositionX(rect, xRangeCarSys, grid))
                If (New RangeF(rect.Left, rect.Right).Contains(y)) Then
                    Me.DrawLine(g, pen, rect, xRangeCarSys, yRangeCarSys, grid, yRangeCarSys.Max, grid, yRangeCarSys.Min)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Draws a horizontal line across the x range at each grid value of the y range. The local
        ''' named x holds the vertical pixel from GetPositionY, and only values between Top and
        ''' Bottom are drawn.
        ''' </summary>
        Public Overridable Sub DrawGridsY(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, grids As Double())
            If g Is Nothing Then Exit Sub
            If rect.Width < 1 Then Exit Sub
            If rect.Height < 1 Then Exit Sub

            For Each grid As Double In grids
                ' x-Koordinate der Linie
                Dim x As Integer = CInt(Me.GetPositionY(rect, yRangeCarSys, grid))
                If (New RangeF(rect.Top, rect.Bottom).Contains(x)) Then
                    Me.DrawLine(g, pen, rect, xRangeCarSys, yRangeCarSys, xRangeCarSys.Min, grid, xRangeCarSys.Max, grid)
                End If
            Next
        End Sub

        ''' <summary>
        ''' STpoint entry point: each point is converted with ToPoint, and the series is drawn
        ''' without point markers (pointMarked False).
        ''' </summary>
        Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArrayST As STpoint(),
                                           pointStepped As Boolean, yFlags As OsiFlagCollection,
                                           yFlagFont As Font, yFlagVisible As Boolean) As Point()
            Dim pointArray As Point() = Nothing
            ReDim pointArray(pointArrayST.Length - 1)
            For i As Integer = 0 To pointArrayST.Length - 1
                pointArray(i) = pointArrayST(i).ToPoint
            Next
            Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, pointArray, pointStepped, False, yFlags, yFlagFont, yFlagVisible)
        End Function
        ''' <summary>
        ''' Entry for whole-number points. The OsiPointF slot is left Nothing, so the private
        ''' overload knows which array to read.
        ''' </summary>
        Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArray As Point(),
                                           pointStepped As Boolean, pointMarked As Boolean, yFlags As OsiFlagCollection,
                                           yFlagFont As Font, yFlagVisible As Boolean) As Point()
            Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, pointArray, Nothing, pointStepped, pointMarked, yFlags, yFlagFont, yFlagVisible)
        End Function
        ''' <summary>
        ''' Entry for OsiPointF points. The Point slot is left Nothing.
        ''' </summary>
        Public Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArrayF As OsiPointF(),
                                           pointStepped As Boolean, pointMarked As Boolean, yFlags As OsiFlagCollection,
                                           yFlagFont As Font, yFlagVisible As Boolean) As Point()
            Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, Nothing, pointArrayF, pointStepped, pointMarked, yFlags, yFlagFont, yFlagVisible)
        End Function
        ''' <summary>
        ''' Turns pointMarked into a marker size: 4x4 pixels when marked, 0x0 (no markers)
        ''' otherwise.
        ''' </summary>
        Private Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArray As Point(), pointArrayF As OsiPointF(),
                                           pointStepped As Boolean, pointMarked As Boolean, yFlags As OsiFlagCollection,
                                           yFlagFont As Font, yFlagVisible As Boolean) As Point()
            Return DrawPoints(g, bounds, pen, xRangeCarSys, yRangeCarSys, pointArray, pointArrayF, pointStepped, CType(IIf(pointMarked, New Size(4, 4), New Size(0, 0)), Size), yFlags, yFlagFont, yFlagVisible)
        End Function
        ''' <summary>
        ''' Draws a series and returns the pixel points it drew, or an empty array when nothing
        ''' could be drawn. The steps are: set up the flag state, convert the values to pixels
        ''' (thinning dense series), draw the lines and flag markers, and then draw the point
        ''' markers. When both arrays are given, the OsiPointF array is used.
        ''' </summary>
        Protected Overridable Function DrawPoints(g As Graphics, bounds As Rectangle, pen As Pen, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointArray As Point(), pointArrayF As OsiPointF(),
                                           pointStepped As Boolean, pointSize As Size, yFlags As OsiFlagCollection,
                                           yFlagFont As Font, yFlagVisible As Boolean) As Point()

            If g Is Nothing Then Return {} 'Exit
            If pen Is Nothing Then Return {} 'Exit
            ' A transparent or empty pen colour means "series hidden". Returning before conversion
            ' also leaves the shared output buffer untouched.
            Select Case pen.Color
                Case Color.Transparent, Color.Empty
                    Return {} 'Exit
            End Select
            If bounds.Width < 1 Then Return {}
            If bounds.Height < 1 Then Return {}
            If pointArray Is Nothing AndAlso pointArrayF Is Nothing Then Return {}

            Dim isPointF As Boolean = (pointArrayF IsNot Nothing)

            Dim pointArrayLength As Integer = 0
            Dim pixelPointArray As Point() = Nothing

            If isPointF Then
                pointArrayLength = pointArrayF.Length
            Else
                pointArrayLength = pointArray.Length
            End If

            If pointArrayLength = 0 Then Return {}

            Dim yFlagList As List(Of Point) = Nothing
            Dim iFlagList As List(Of Integer) = Nothing
            Dim yFlagDetectValue As Single = Nothing
            Dim nNaN As Integer = Nothing

            ' Flag handling is switched on only when flags exist. yFlagList and iFlagList then
            ' collect flagged points and their pixel columns during conversion, and they stay
            ' Nothing otherwise.
            If yFlags IsNot Nothing AndAlso yFlags.Count > 0 Then
                yFlagList = New List(Of Point)
                iFlagList = New List(Of Integer)
                yFlagDetectValue = yFlags.DetectValue
                ' A NaN detect value cannot be compared, so the fixed value -32768 takes its place
                ' and also becomes nNaN, the marker row for NaN points.
                If Single.IsNaN(yFlagDetectValue) Then
                    yFlagDetectValue = -32768
                    nNaN = CInt(yFlagDetectValue)
                Else
                    ' Otherwise nNaN is the first whole number above the detect value that is not
                    ' itself a flag value. With detect value 100 and flags at 101 and 102, nNaN
                    ' becomes 103, so NaN markers never collide with a real flag value.
                    nNaN = CInt(yFlagDetectValue)
                    Do
                        nNaN += 1
                    Loop Until Not yFlags.Contains(nNaN)
                End If
            End If

            Dim pointTraffic As Boolean = False
            ' pointTraffic comes back True when the series was thinned or had crowded pixel
            ' columns; later steps skip markers and flag images in that case.
            pixelPointArray = Me.drawPoints_covToPixelPointArray(pointArrayF, pointArray, isPointF, pointArrayLength, bounds, xRangeCarSys, yRangeCarSys, pointTraffic, yFlags, yFlagDetectValue, yFlagList, iFlagList, Nothing, nNaN)

            ' Without flags, the detect value is still Nothing (0). It is replaced by
            ' Integer.MaxValue, so the flag test in drawPoints_drawLines does not match ordinary
            ' pixel rows.
            If yFlagDetectValue = Nothing Then yFlagDetectValue = 2147483647


            ' drawPoints_drawLines returns False only when no pixel points are left; point markers
            ' are drawn only when it returns True.
            If drawPoints_drawLines(g, bounds, xRangeCarSys, yRangeCarSys, pen, yFlagFont, pixelPointArray, pointTraffic, yFlags, yFlagVisible, yFlagList, iFlagList, yFlagDetectValue, nNaN, pointStepped) Then

                drawPoints_drawEllipses(g, pen, pixelPointArray, pointTraffic, pointSize)
            End If

            Return pixelPointArray
        End Function
        ''' <summary>
        ''' Draws the converted series. A single point becomes a one-pixel square. Stepped series,
        ''' and series with flag points, are drawn segment by segment so flagged points can be left
        ''' out or shown as flag images. Everything else is one DrawLines call. Clears yFlagList at
        ''' the end; it is ByRef, so the caller's variable is set to Nothing as well.
        ''' </summary>
        Private Function drawPoints_drawLines(ByRef g As Graphics, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pen As Pen,
                                              tfont As Font, ByRef pixelPointArray As Point(), pointTraffic As Boolean, yFlags As OsiFlagCollection, yFlagVisible As Boolean, ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yFlagDetectValue As Single, nNaN As Integer,
                                               ByRef pointStepped As Boolean) As Boolean
            If pixelPointArray.Length = 0 Then Return False 'Fehler keine Darstellbaren punkte

            ' A line needs two points, so a lone point is filled as a 1x1 square with the pen's
            ' brush instead.
            If pixelPointArray.Length = 1 Then
                'Es wurde nur ein Punkt konvertiert. In diesem Fall kann kein 
                'Linie gezeichnet werden, weshalb er als Rechteck dargestellt wird.
                g.FillRectangle(pen.Brush, New Rectangle(pixelPointArray(0).X, pixelPointArray(0).Y, 1, 1))
            Else
                ' The per-segment loop is needed whenever flags are present, even for unstepped
                ' series, because flag points must not be joined by ordinary lines.
                If pointStepped OrElse (yFlagList IsNot Nothing AndAlso yFlagList.Count > 0) Then
                    'Linien sind als Treppe darzustellen

                    Dim p1 As Point, p2 As Point

                    Dim _lightBrush As New SolidBrush(Color.FromArgb(100, pen.Color))
                    Try
                        For i As Integer = 0 To pixelPointArray.Length - 2
                            p1 = pixelPointArray(0 + i)
                            p2 = pixelPointArray(1 + i)

                            ' t1 and t2 mark flag points. Flag points carry their raw value (or
                            ' nNaN) as Y, so they are recognised by being at or beyond the detect
                            ' value: above it for a non-negative detect value, below it for a
                            ' negative one.
                            Dim t1 As Boolean
                            Dim t2 As Boolean
                            Select Case yFlagDetectValue
                                Case Is >= 0
                                    t1 = p1.Y >= yFlagDetectValue
                                    t2 = p2.Y >= yFlagDetectValue
                                Case Else
                                    t1 = p1.Y <= yFlagDetectValue
                                    t2 = p2.Y <= yFlagDetectValue
                            End Select

                            ' A pixel row can pass the value test by chance, so a point also has
                            ' to sit in a column recorded in iFlagList during conversion.
                            t1 = t1 AndAlso iFlagList.Contains(pixelPointArray(0 + i).X)
                            t2 = t2 AndAlso iFlagList.Contains(pixelPointArray(1 + i).X)
                            ' A segment between two flag points joins no real values, so nothing
                            ' is drawn for it.
                            If t1 AndAlso t2 Then Continue For
                            If Not t1 AndAlso Not t2 Then

                                ' A stepped segment goes horizontally first and then vertically:
                                ' p1 (10,50) and p2 (20,30) give (10,50)-(20,50) and
                                ' (20,50)-(20,30).
                                If pointStepped Then
                                    g.DrawLine(pen, p1.X, p1.Y, p2.X, p1.Y)
                                    g.DrawLine(pen, p2.X, p1.Y, p2.X, p2.Y)
                                Else
                                    g.DrawLine(pen, p1.X, p1.Y, p2.X, p2.Y)
                                End If
                            Else
                                ' A mixed segment draws no ordinary line. Only a change from a
                                ' value point to a flag point draws a flag image, with the value
                                ' point p1 on its left.
                                If yFlagVisible Then

                                    If t1 AndAlso Not t2 Then Continue For
                                    If t2 AndAlso Not t1 Then
                                        Me.drawPoints_drawFlagImage(g, xRangeCarSys, yRangeCarSys, pen, tfont, _lightBrush, pointTraffic, yFlags, p2, p1, value2FlagRelation.valueLeftToFlag, nNaN)

                                    End If
                                End If
                            End If

                        Next
                    Finally
                        If _lightBrush IsNot Nothing Then _lightBrush.Dispose()
                    End Try
                Else
                    ' Without steps or flags the whole series goes to GDI+ in one call, the
                    ' fastest path.
                    g.DrawLines(pen, pixelPointArray)
                End If

                ' The flag list belongs to this drawing pass only; clearing it lets the next
                ' DrawPoints call start empty.
                If yFlagList IsNot Nothing Then yFlagList.Clear() : yFlagList = Nothing
            End If

            Return True
        End Function

        ''' <summary>
        ''' Draws one flag at the column of pFlag and the height of the value point before it. It
        ''' draws a connecting line, an optional circle, an optional bitmap above the circle and
        ''' optional text beside it, each switched by bits of fd.Visible. Crowded series get no
        ''' flags.
        ''' </summary>
        Private Sub drawPoints_drawFlagImage(g As Graphics, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pen As Pen, font As Font _
                                             , lightBrush As Brush, pointTraffic As Boolean, yFlags As OsiFlagCollection _
                                             , pFlag As Point, pValue As Point _
                                             , relation As value2FlagRelation, nNaN As Integer)
            ' With pointTraffic, a pixel column may hold several flag values, and only single
            ' flags are drawn.
            If Not pointTraffic Then
                Const diffX As Integer = 16 'if pointTraffic:  Somehow print the multi-values

                Dim f As Single = pFlag.Y
                ' NaN values were stored with the nNaN marker as Y, so the marker is turned back
                ' into NaN before the flag is looked up by value.
                If f = nNaN Then f = Single.NaN

                Dim fd As OsiFlagData = yFlags.Flag(f)

                If fd IsNot Nothing Then
                    Dim x As Integer = pFlag.X
                    ' The flag takes the height of the value point, so the line drawn next is
                    ' horizontal, from the value to the flag's column.
                    pFlag.Y = pValue.Y

                    g.DrawLine(pen, pValue.X, pValue.Y, pFlag.X, pFlag.Y)

                    If CInt(fd.Visible) <> 0 Then
                        Dim r As Rectangle
                        Dim t As Integer = diffX

                        Dim d As Integer = CInt(t / 2)
                        ' The circle is 16 px wide, centred on the flag point: a flag at (100,50)
                        ' gives the rectangle (92,42,16,16).
                        r = New Rectangle(pFlag.X - d, pFlag.Y - d, t, t)

                        ' The Image bit draws a translucent filled circle with the pen as outline.
                        ' The smoothing mode is restored afterwards so later drawing on the same
                        ' Graphics is unaffected.
                        If (fd.Visible And OsiFlagParam.Image) <> 0 Then
                            Dim s As Drawing2D.SmoothingMode = g.SmoothingMode
                            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                            g.FillEllipse(lightBrush, r)
                            g.DrawEllipse(pen, r)

                            g.SmoothingMode = s
                        End If

                        Dim s_text As String = fd.Text
                        Dim b As Bitmap = fd.Image
                        Dim s_Point As Point = Nothing
                        Dim r_Text As Rectangle = Nothing
                        Dim s_size As Size = Nothing

                        ' The anchor starts one circle height (16 px) above the flag point. For
                        ' valueLeftToFlag it also moves left by half the circle width (8 px).
                        s_Point.Y = -r.Height

                        Select Case relation
                            Case value2FlagRelation.valueLeftToFlag
                                s_Point.X = s_Point.X - r.Width / 2
                        End Select

                        ' The Bitmap bit draws the bitmap with its bottom edge 16 px above the
                        ' flag point, which is 8 px above the circle. r_Text records where the
                        ' bitmap went, so the text can follow it.
                        If (fd.Visible And OsiFlagParam.Bitmap) <> 0 AndAlso BitmapEx.IsNotEmptyOrNull(b) Then
                            s_Point.Y = s_Point.Y - b.Height
                            r_Text.Location = pFlag + s_Point
                            r_Text.Size = b.Size
                            g.DrawImage(b, r_Text.Location)
                        End If

                        If (fd.Visible And OsiFlagParam.Text) <> 0 AndAlso Not String.IsNullOrEmpty(s_text) Then
                            Dim textSize As Size = TextRenderer.MeasureText(s_text, font)
                            ' The measured text size grows by 20% in each direction as a margin:
                            ' 50x15 becomes 60x18.
                            textSize += New Size(CInt(textSize.Width * 0.2), CInt(textSize.Height * 0.2))

                            ' With no bitmap placed, the text gets an anchor of zero width and 16
                            ' px height above the circle, raised by the taller of the text height
                            ' and 16.
                            If r_Text = EmptyRectangle Then
                                s_size = New Drawing.Size(0, t)
                                If textSize.Height > s_size.Height Then
                                    s_Point.Y = s_Point.Y - textSize.Height
                                Else
                                    s_Point.Y = s_Point.Y - s_size.Height
                                End If
                                r_Text.Location = pFlag + s_Point
                                r_Text.Size = s_size

                            End If

                            Dim RText As New Rectangle
                            ' The text starts right of the bitmap, or right of the zero-width
                            ' anchor. A taller anchor stretches the text box; a taller text box is
                            ' moved up to centre it on the anchor.
                            RText.Location = r_Text.Location + New Point(r_Text.Width, 0)
                            RText.Size = textSize
                            If r_Text.Height > RText.Height Then
                                RText.Size = New Size(RText.Width, r_Text.Height)
                            Else
                                ' An anchor 16 px high and a text box 24 px high move the text up
                                ' by 4 px.
                                RText.Location = RText.Location - New Point(0, (RText.Height - r_Text.Height) / 2)
                            End If

                            Dim s1 As Drawing.Text.TextRenderingHint = g.TextRenderingHint

                            ' Created once and kept in a field, because a StringFormat is needed
                            ' for every flag text. Dispose frees it.
                            If _flagTextStringFormat Is Nothing Then
                                _flagTextStringFormat = New StringFormat
                                _flagTextStringFormat.LineAlignment = StringAlignment.Center
                            End If
                            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias 'wird für hover don ellipse und flag benutzt.
                            g.DrawString(s_text, font, pen.Brush, RText, _flagTextStringFormat)

                            g.TextRenderingHint = s1
                        End If

                        b = Nothing
                        fd = Nothing
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws a filled ellipse of pointSize centred on each pixel point. Nothing is drawn when
        ''' pointSize is 0x0, or when the series is crowded and the mouse is moving, to keep redraws
        ''' light.
        ''' </summary>
        Private Sub drawPoints_drawEllipses(ByRef g As Graphics, ByRef pen As Pen, ByRef pixelPointArray As Point(), ByVal pointTraffic As Boolean, ByRef pointSize As Size)
            If pointTraffic AndAlso _drawPoints_mouseMovement Then Exit Sub
            If pointSize = _emptyPointSize Then Exit Sub

            ' A 4x4 marker gives half sizes 2 and 2, so a point at (50,30) is filled in the
            ' rectangle (48,28,4,4).
            Dim w As Integer = CInt(pointSize.Width / 2)
            Dim h As Integer = CInt(pointSize.Height / 2)

            Dim mode As System.Drawing.Drawing2D.SmoothingMode = g.SmoothingMode
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            For Each c As Point In pixelPointArray
                g.FillEllipse(pen.Brush, New Rectangle(c.X - w, c.Y - h, pointSize.Width, pointSize.Height))
            Next

            g.SmoothingMode = mode
        End Sub

        ''' <summary>
        ''' Maps all points to pixels into pixelPointArray, resizing it to pointArrayLength, and
        ''' draws them as one wide, faint line under the series.
        ''' </summary>
        Private Sub drawPoints_PointMarked(ByRef pixelPointArray As Point(), ByRef g As Graphics,
                                           pointArrayLength As Integer, ByRef pen As Pen,
                                           ByRef pointArrayF As PointF(), ByRef pointArray As Point(),
                                           isPointF As Boolean, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF)
            'Punkte markieren
            Array.Resize(pixelPointArray, pointArrayLength)
            For i As Integer = 0 To pointArrayLength - 1
                If isPointF Then
                    pixelPointArray(i).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(i).X))
                    pixelPointArray(i).Y = CInt(Me.GetPositionY(rect, yRangeCarSys, pointArrayF(i).Y))
                Else
                    pixelPointArray(i).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(i).X))
                    pixelPointArray(i).Y = CInt(Me.GetPositionY(rect, yRangeCarSys, pointArray(i).Y))
                End If
            Next
            ' The pen itself is changed to width 6 and alpha 50 for the highlight. Afterwards it
            ' is set to alpha 255 and width 1, not back to its earlier values.
            pen.Width = 6
            pen.Color = Color.FromArgb(50, pen.Color.R, pen.Color.G, pen.Color.B)
            g.DrawLines(pen, pixelPointArray)
            pen.Color = Color.FromArgb(255, pen.Color.R, pen.Color.G, pen.Color.B)
            pen.Width = 1
        End Sub

        ''' <summary>
        ''' Converts the series to pixel points. The pixel columns of the first and last point give
        ''' the span. Series with at most constMaxPointPerPixel points per spanned column are
        ''' converted point by point; denser series are thinned per column and marked as
        ''' pointTraffic.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray(ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(),
                                                 isPointF As Boolean,
                                              pointArrayLength As Integer, rect As Rectangle,
                                              xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                              ByRef pointTraffic As Boolean,
                                              ByRef yFlags As OsiFlagCollection,
                                              ByRef yFlagDetectValue As Single,
                                              ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yLastValue As Single, nNaN As Integer
                                              ) As Point()
            'convert points to screen pixels
            Dim outputPixelPointArray As Point() = drawPoints_covToPixelPointArray_reDimPointArrayBuffer(pointArrayLength)

            Dim _xS As Integer : Dim _xE As Integer : Dim _xD As Integer
            drawPoints_covToPixelPointArray_xAxisData(_xS, _xE, _xD, rect, xRangeCarSys, isPointF, pointArrayF, pointArray)

            ' With the first point at column 100 and the last at 399, the span is 300 columns. 500
            ' points (at most 600) are converted one by one; 1000 points are thinned. A span of
            ' zero or less, with the last point left of the first, returns no points.
            If _xD <= 0 Then
                Return {}
            ElseIf pointArrayLength <= Me.constMaxPointPerPixel * _xD Then
                Return drawPoints_covToPixelPointArray_allPoints(outputPixelPointArray, pointArrayF, pointArray, isPointF, pointArrayLength, rect, xRangeCarSys, yRangeCarSys, pointTraffic, yFlags, yFlagDetectValue, yFlagList, iFlagList, yLastValue, nNaN)
            Else
                pointTraffic = True
                Return drawPoints_covToPixelPointArray_dimPoints(outputPixelPointArray, pointArrayF, pointArray, isPointF, pointArrayLength, rect, xRangeCarSys, yRangeCarSys, yFlags, yFlagDetectValue, yFlagList, iFlagList, yLastValue, nNaN, _xS, _xE, _xD)
            End If
        End Function
        ''' <summary>
        ''' Reuses one buffer across calls to avoid a new array per repaint. It is zeroed each time,
        ''' because the thinning pass uses Y = -1 in it to mark entries whose pixel X is already
        ''' cached.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_reDimPointArrayBuffer(pointArrayLength As Integer) As Point()
            If Me._drawPoints_outputPixelPointArray Is Nothing OrElse Me._drawPoints_outputPixelPointArray.Length <> pointArrayLength Then
                ReDim Preserve Me._drawPoints_outputPixelPointArray(pointArrayLength - 1)
            End If
            Array.Clear(Me._drawPoints_outputPixelPointArray, 0, Me._drawPoints_outputPixelPointArray.Length)
            Return Me._drawPoints_outputPixelPointArray
        End Function
        ''' <summary>
        ''' Only the first and last points are mapped here, so the span is worked out from the
        ''' series ends. The span includes both end columns: columns 10 to 12 give 3.
        ''' </summary>
        Private Sub drawPoints_covToPixelPointArray_xAxisData(ByRef xS As Integer, ByRef xE As Integer, ByRef xD As Integer, rect As Rectangle, xRangeCarSys As RangeF, isPointF As Boolean, ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point())
            'start iValue
            If isPointF Then
                xS = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(0).X))
            Else
                xS = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(0).X))
            End If

            ' ende iValue
            If isPointF Then
                xE = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(pointArrayF.Length - 1).X))
            Else
                xE = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(pointArray.Length - 1).X))
            End If

            ' Anzahl der auszugebenden Pixel
            xD = xE - xS + 1
        End Sub
        ''' <summary>
        ''' Converts every point, with flag handling for Y. It also sets pointTraffic once three or
        ''' more consecutive points share a pixel column; after that, the count is no longer
        ''' checked.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_allPoints(ByRef outputPixelPointArray As Point(),
                                              ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(),
                                              isPointF As Boolean,
                                              pointArrayLength As Integer, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                              ByRef pointTraffic As Boolean,
                                              ByRef yFlags As OsiFlagCollection, ByRef yFlagDetectValue As Single,
                                              ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yLastValue As Single, nNaN As Integer
                                              ) As Point()

            Dim pixelPoint As New Point
            Dim lastPixelPoint As Point = Nothing : lastPixelPoint.X = Integer.MinValue
            Dim countPoint As Integer = 0


            For i As Integer = 0 To pointArrayLength - 1
                If isPointF Then
                    pixelPoint.X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(i).X))
                    pixelPoint.Y = CInt(Me.drawPoints_getPositionY(rect, yRangeCarSys, pixelPoint.X, pointArrayF(i).Y, yFlags, yFlagDetectValue, yFlagList, iFlagList, yLastValue, nNaN))
                Else
                    pixelPoint.X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(i).X))
                    pixelPoint.Y = CInt(Me.drawPoints_getPositionY(rect, yRangeCarSys, pixelPoint.X, pointArray(i).Y, yFlags, yFlagDetectValue, yFlagList, iFlagList, yLastValue, nNaN))
                End If

                outputPixelPointArray(i) = pixelPoint

                ' The count is checked when the column changes. Columns 5,5,5,6 reach a count of 2
                ' on the change to 6, and 2 > 1 sets pointTraffic.
                If Not pointTraffic Then
                    If pixelPoint.X = lastPixelPoint.X Then
                        countPoint += 1
                    Else
                        pointTraffic = countPoint > Me.constMaxPointPerPixel - 1
                        countPoint = 0
                    End If
                    lastPixelPoint = pixelPoint
                End If
            Next

            Return outputPixelPointArray
        End Function
        ''' <summary>
        ''' Two passes: xScann finds, for every pixel column, which source indices fall into it;
        ''' yScann reduces each column to at most four points, plus its flag points.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_dimPoints(ByRef outputPixelPointArray As Point(),
                                              ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(),
                                              isPointF As Boolean, pointArrayLength As Integer, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                              ByRef yFlags As OsiFlagCollection, ByRef yFlagDetectValue As Single,
                                              ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yLastValue As Single, nNaN As Integer,
                                              xS As Integer, xE As Integer, xD As Integer
                                              ) As Point()

            Dim iArray As Point() = drawPoints_covToPixelPointArray_dimPoints_xScann(outputPixelPointArray, pointArrayF, pointArray, isPointF, pointArrayLength, rect, xRangeCarSys, yRangeCarSys, yFlags, yFlagDetectValue, yFlagList, yLastValue, xS, xE, xD)
            Return drawPoints_covToPixelPointArray_dimPoints_yScann(outputPixelPointArray, pointArrayF, pointArray, isPointF, pointArrayLength, rect, xRangeCarSys, yRangeCarSys, yFlags, yFlagDetectValue, yFlagList, iFlagList, yLastValue, nNaN, iArray)
        End Function
        ''' <summary>
        ''' Fills iArray with one entry per pixel column, from xS to xE. An entry holds the first
        ''' and last source index of the points mapped into that column, or xLastLabel (-1,-1) for a
        ''' column with no points. During this pass, outputPixelPointArray serves as a cache of
        ''' pixel X per source index.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_dimPoints_xScann(ByRef outputPixelPointArray As Point(),
                                              ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(),
                                              isPointF As Boolean, pointArrayLength As Integer, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                              ByRef yFlags As OsiFlagCollection, ByRef yFlagDetectValue As Single,
                                              ByRef yFlagList As List(Of Point), ByRef yLastValue As Single,
                                              xS As Integer, xE As Integer, xD As Integer
                                              ) As Point()
            'Punkte arrays sind dichter dargestellt als das ausgabe Punkte array besitzt. Dieses Verfahren berechnet, ab an jeder 
            'Pixelstelle einen Min und einen Max Wert gezeichnet wird, in diesem Fall ein 3 Punkte Array erstellt. Außerdem werden überflüssige
            'Punkte aussortiert, um den physischen Platzverbrauch des Arrays zu minimieren.

            Dim iX As Integer
            Dim iY As Integer
            ' One entry per spanned pixel column; an entry's index is its column minus xS.
            Dim iArray As Point() = Nothing : ReDim iArray(xD - 1)

            'Laufindex fuer vorherigen x und y Wert und Anzahl der angelegten Punkte initialisieren
            'xLast: Letzte Pixelstelle, mit Wert vorfuellen, der nie getroffen wird
            ', sowie ein Zaehler in yLast
            Dim xLast As Integer = 0
            Dim yLast As Integer = 0
            ' (-1,-1) marks an empty column. Its Y of -1 is also the "pixel X cached" mark in
            ' outputPixelPointArray.
            Dim xLastLabel As New Point(-1, -1)

            For xi As Integer = xS To xE

                'nächste x stelle finden in dem des PointArray liegt.
                Dim i As Point = drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi, xLast, pointArrayLength - 1, pointArrayF, pointArray, isPointF, outputPixelPointArray, rect, xRangeCarSys, xLastLabel)

                ' A column's first index is the one after the previous column's last index. The
                ' found Y is the column's last index, so the columns cover the source indices
                ' without gaps or overlaps.
                If i <> xLastLabel Then
                    iArray(xi - xS) = New Point(xLast, i.Y)
                    xLast = i.Y + 1
                    yLast = yLast + 1

                    iX = iArray(xi - xS).X
                    iY = iArray(xi - xS).Y

                    ' Caches the pixel X of the column's first and last index and marks them with
                    ' Y = -1, so later searches do not map them again.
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
                    ' Columns without points keep the empty marker, and yScann skips them.
                    iArray(xi - xS) = xLastLabel
                End If
            Next

            Return iArray
        End Function
        ''' <summary>
        ''' Reduces each column's index range to pixel points: the first value, the smallest, the
        ''' largest and the last, skipping repeats. Flag values (NaN, or beyond the detect value)
        ''' are taken out of this reduction and appended as flag points after the column's points.
        ''' The resulting array replaces outputPixelPointArray.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_dimPoints_yScann(ByRef outputPixelPointArray As Point(),
                                              ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(),
                                              isPointF As Boolean, pointArrayLength As Integer, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                              ByRef yFlags As OsiFlagCollection, ByRef yFlagDetectValue As Single,
                                              ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yLastValue As Single, nNaN As Integer,
                                              ByRef iArray As Point()
                                              ) As Point()

            'y-scann. 
            'for each point in Array, find the min- and max values

            Dim y1 As Single
            Dim y2 As Single

            ' Collects the thinned points of all columns in column order; its length is not known
            ' in advance.
            Dim y_list As New List(Of Point)
            Dim current_iStartPoint As New Point(-1, -1)
            Dim iLast As Integer
            Dim y As Integer
            Dim s As Single : Dim l As Single
            Dim v As Integer
            Dim yFlagList_Part As List(Of Point) = Nothing
            If yFlagList IsNot Nothing Then yFlagList_Part = New List(Of Point)
            Dim _ed1 As Boolean = False
            Dim _ed2 As Boolean = False
            For j As Integer = 0 To iArray.Length - 1
                _ed2 = False
                _ed1 = False
                ' v is the cached pixel X of the column's first index, shared by every point the
                ' column produces. iLast and y are the column's first and last source index.
                If iArray(j) <> current_iStartPoint Then
                    v = outputPixelPointArray(iArray(j).X).X
                    iLast = iArray(j).X
                    y = iArray(j).Y

                    ' Moves the column's start forward (_ed2) and its end back (_ed1) past flag
                    ' values, so the first and last values used for line continuity are real
                    ' values. Each flag value met is recorded once as a flag point.
                    Do
                        If isPointF Then
                            If _ed1 Then
                                y2 = pointArrayF(y).Y
                            ElseIf _ed2 Then
                                y1 = pointArrayF(iLast).Y
                            Else
                                y1 = pointArrayF(iLast).Y
                                y2 = pointArrayF(y).Y
                            End If
                        Else
                            If _ed1 Then
                                y2 = pointArray(y).Y
                            ElseIf _ed2 Then
                                y1 = pointArray(iLast).Y
                            Else
                                y1 = pointArray(iLast).Y
                                y2 = pointArray(y).Y
                            End If
                        End If

                        If _ed1 Then
                            _ed1 = False
                        Else
                            If yFlagList_Part IsNot Nothing Then
                                ' A flag value at the start is recorded only when it differs from
                                ' the previous one. A run of NaNs gives a single nNaN marker, so
                                ' one flag image stands for the run.
                                If Single.IsNaN(y1) OrElse ((yFlagDetectValue > 0 AndAlso y1 >= yFlagDetectValue OrElse yFlagDetectValue < 0 AndAlso y1 <= yFlagDetectValue)) Then

                                    ' yFlagList_Part werden erst ein nachdem actuelleArray hizugefügt um fehlerhafter zeichnungen zu vermeiden
                                    If Single.IsNaN(y1) Then
                                        If Single.IsNaN(y1) AndAlso Single.IsNaN(yLastValue) Then
                                        Else
                                            yFlagList_Part.Add(New Point(v, nNaN))
                                        End If
                                        yLastValue = y1
                                    Else
                                        If yLastValue <> y1 Then
                                            yFlagList_Part.Add(New Point(v, CInt(y1)))
                                            yLastValue = y1
                                        End If
                                    End If

                                    iFlagList.Add(v)

                                    ' When start and end meet, every value of the column is a flag
                                    ' value; the column then adds only its flag points.
                                    If iLast >= y Then
                                        GoTo lbl1
                                    End If

                                    iLast = iLast + 1
                                    _ed2 = True
                                    Continue Do 'wen aktueller wert ein flagwert ist, dann soll der letzte oder vorherige wert nicht kosistentiert werden.
                                End If
                            End If
                        End If

                        If yFlagList_Part IsNot Nothing Then
                            ' The same test for the end of the column's range. Afterwards the end
                            ' moves back one index and the loop reads the new last value.
                            If Single.IsNaN(y2) OrElse (yFlagDetectValue > 0 AndAlso y2 >= yFlagDetectValue OrElse yFlagDetectValue < 0 AndAlso y2 <= yFlagDetectValue) Then
                                If Single.IsNaN(y2) Then
                                    If Single.IsNaN(y2) AndAlso Single.IsNaN(yLastValue) Then
                                    Else
                                        yFlagList_Part.Add(New Point(v, nNaN))
                                    End If
                                    yLastValue = y2
                                Else
                                    If yLastValue <> y2 Then
                                        yFlagList_Part.Add(New Point(v, CInt(y2)))
                                        yLastValue = y2
                                    End If
                                End If

                                iFlagList.Add(v)
                                If y <= iLast Then
                                    GoTo lbl1
                                End If
                                y = y - 1
                                _ed1 = True
                                Continue Do 'wen aktueller wert ein flagwert ist, dann soll der letzte oder vorherige wert nicht kosistentiert werden.
                            End If
                        End If

                        Exit Do
                    Loop

                    ' The smallest and largest start at opposite extremes, so the first real value
                    ' replaces both.
                    s = 2147483647
                    l = -2147483648

                    Dim ed As Boolean = False
                    Dim edLast As Boolean = Single.IsNaN(yLastValue)

                    ' Finds the lowest and highest real value of the column. Flag values met here
                    ' are recorded, unless they repeat the last one, and are left out of the
                    ' range.
                    For i As Integer = iLast To y
                        If isPointF Then
                            y2 = pointArrayF(i).Y
                        Else
                            y2 = pointArray(i).Y
                        End If
                        ed = Single.IsNaN(y2)

                        '- FLagList waerend der schleife, damit die schleife die punkt wieder zuruch auf ursprungs position setzen kann.
                        If yFlagList_Part IsNot Nothing Then
                            ' A flagged value is recorded and skipped, so a NaN or an extreme flag
                            ' value never becomes the column's minimum or maximum.
                            If ed OrElse (yFlagDetectValue > 0 AndAlso y2 >= yFlagDetectValue OrElse yFlagDetectValue < 0 AndAlso y2 <= yFlagDetectValue) Then
                                If ed Then
                                    If ed AndAlso edLast Then
                                        'nur einmal das wert hightlight hinzufügen.
                                    Else
                                        yFlagList_Part.Add(New Point(v, nNaN)) 'wenn ed dan einzelne pickes und nicht NaN rechteck 
                                        yLastValue = y2
                                        edLast = Single.IsNaN(yLastValue)
                                    End If
                                Else
                                    If edLast OrElse yLastValue <> y2 Then
                                        'nur einmal das wert hightlight hinzufügen.
                                        yFlagList_Part.Add(New Point(v, CInt(y2)))
                                        yLastValue = y2
                                        edLast = False
                                    End If
                                End If

                                iFlagList.Add(v)
                                Continue For 'ed soll nicht mit hinzugefügt werden
                            End If
                        End If

                        If s > y2 Then s = y2 'kleinster y-wert hinzufügen
                        If l < y2 Then l = y2 'größter y-wert hinzufügen
                    Next

                    ' Raw values are kept so that equal values reuse an already mapped pixel
                    ' instead of being mapped again. Each drawPoints_getPositionY call also
                    ' updates yLastValue and the flag lists.
                    Dim y1Raw As Single = y1 : Dim sRaw As Single = s : Dim lRaw As Single = l
                    y1 = drawPoints_getPositionY(rect, yRangeCarSys, v, y1, yFlags, yFlagDetectValue, yFlagList_Part, iFlagList, yLastValue, nNaN)
                    If s = y1Raw Then s = y1 Else s = drawPoints_getPositionY(rect, yRangeCarSys, v, s, yFlags, yFlagDetectValue, yFlagList_Part, iFlagList, yLastValue, nNaN)
                    If l = sRaw Then l = s Else l = drawPoints_getPositionY(rect, yRangeCarSys, v, l, yFlags, yFlagDetectValue, yFlagList_Part, iFlagList, yLastValue, nNaN)
                    If y2 = lRaw Then y2 = l Else y2 = drawPoints_getPositionY(rect, yRangeCarSys, v, y2, yFlags, yFlagDetectValue, yFlagList_Part, iFlagList, yLastValue, nNaN)

                    ' Points are added only when they differ from the one before. Values 5,9,2,7
                    ' in one column give four points: 5 (first), 2 (lowest), 9 (highest) and 7
                    ' (last). Values 3,3,3 give one.
                    y_list.Add(New Point(v, CInt(y1)))
                    If s <> y1 Then y_list.Add(New Point(v, CInt(s)))
                    If l <> s Then y_list.Add(New Point(v, CInt(l)))
                    If y2 <> l Then y_list.Add(New Point(v, CInt(y2)))
' Also reached by GoTo when a column holds only flag values. The column's flag points are appended
' after its ordinary points, to y_list for drawing and to yFlagList for the flag test in
' drawPoints_drawLines.
lbl1:
                    If yFlagList_Part IsNot Nothing Then
                        For i As Integer = 0 To yFlagList_Part.Count - 1
                            y_list.Add(yFlagList_Part(i))
                            yFlagList.Add(yFlagList_Part(i))
                        Next

                        yFlagList_Part.Clear()
                    End If
                End If
            Next

            If yFlagList_Part IsNot Nothing Then yFlagList_Part.Clear() : yFlagList_Part = Nothing

            ' The reduced array is assigned to the ByRef parameter, which holds the caller's local
            ' variable, so the shared field buffer is not replaced.
            outputPixelPointArray = y_list.ToArray
            Return outputPixelPointArray

        End Function

        ''' <summary>
        ''' Gives the pixel row of a value. When flags are active, a NaN yields the nNaN marker and
        ''' a value inside the flag range yields the raw value itself. Both are recorded, with their
        ''' column, in yFlagList and iFlagList, and drawPoints_drawLines and
        ''' drawPoints_drawFlagImage later recognise them by these raw Y values. Ordinary values are
        ''' mapped with GetPositionY.
        ''' </summary>
        Private Function drawPoints_getPositionY(rectY As Rectangle, yRangeCarSys As RangeF, xValue As Single, yValue As Single,
                                                 ByRef yFlags As OsiFlagCollection, ByRef yFlagDetectValue As Single,
                                                 ByRef yFlagList As List(Of Point), ByRef iFlagList As List(Of Integer), ByRef yLastValue As Single, nNaN As Integer
                                                 ) As Single
            If yFlagList IsNot Nothing Then
                ' Only the first NaN of a run adds a flag point. Every NaN still adds its column
                ' to iFlagList, so each affected segment is treated as a flag segment.
                If Single.IsNaN(yValue) Then
                    '- nearly NaN
                    If Single.IsNaN(yValue) AndAlso Single.IsNaN(yLastValue) Then
                    Else
                        yFlagList.Add(New Point(CInt(xValue), nNaN))
                    End If

                    yLastValue = yValue
                    iFlagList.Add(CInt(xValue))

                    Return nNaN
                Else
                    ' A flag value adds a flag point only when it differs from the last value
                    ' seen, so a flat run of one flag value shows one flag.
                    If yFlags.InsideFlagRange(yValue) Then
                        '- nearly hight or low
                        If yValue <> yLastValue Then
                            yFlagList.Add(New Point(CInt(xValue), CInt(yValue)))
                        End If

                        yLastValue = yValue
                        iFlagList.Add(CInt(xValue))

                        Return yValue
                    End If
                End If
            End If

            '- Everything.
            yLastValue = CSng(Me.GetPositionY(rectY, yRangeCarSys, yValue))
            Return yLastValue
        End Function

        ''' <summary>
        ''' Finds the last source index whose pixel column equals xi, searching between iS and iE.
        ''' It starts at iE and halves the distance towards iS until the column matches, which works
        ''' only when pixel X does not decrease along the array. Columns 10,10,11,11,11,12,12,12
        ''' with xi 10 give (1,1); with xi 11 and iS 2, they give (2,4). Pixel X values are cached
        ''' as it goes.
        ''' </summary>
        Private Function drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi As Integer, [iS] As Integer, iE As Integer,
                                                  ByRef pointArrayF As OsiPointF(), ByRef pointArray As Point(), isPointF As Boolean,
                                                  ByRef pixelPointArray As Point(),
                                                  rect As Rectangle, xRangeCarSys As RangeF, iEmpty As Point
                                                  ) As Point
            'ganzzahlige devision mit 2 + 0 = n/4 good
            'ganzzahlige devision mit 2 + 1 = n/2 better
            'ganzzahlige devision mit 2 + 2 = 3n/4 best

            Dim im As Integer = iE
            Dim c1 As Integer = im
            Dim d As Integer
            Dim out As Point

            Do
                If pixelPointArray(im).Y <> -1 Then
                    If isPointF Then
                        pixelPointArray(im).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArrayF(im).X))
                    Else
                        pixelPointArray(im).X = CInt(Me.GetPositionX(rect, xRangeCarSys, pointArray(im).X))
                    End If
                    pixelPointArray(im).Y = -1
                End If

                ' On a match with unchecked indices left above it, the search runs again between
                ' the match and the last index that was too far right. The last matching index
                ' found there becomes the result.
                If pixelPointArray(im).X = xi Then
                    If (c1 - im) > 1 Then
                        'erneuter durchlauf in der mitte nach einem punkt suchen.
                        Dim rekursion As Point = drawPoints_covToPixelPointArray_dimPoints_xScann_FindiRangeX(xi, im, c1, pointArrayF, pointArray, isPointF, pixelPointArray, rect, xRangeCarSys, iEmpty)
                        If rekursion = iEmpty Then Return rekursion

                        out = New Point([iS], rekursion.Y)
                        Exit Do
                    Else
                        out = New Point(im, im)
                        Exit Do
                    End If
                ElseIf pixelPointArray(im).X < xi Then
                    Return iEmpty
                Else
                    ' All candidates down to iS lie right of xi, so the column is empty.
                    If im <= [iS] Then Return iEmpty
                    c1 = im
                    d = im - [iS]
                    If d = 1 Then
                        im = 0 + [iS]
                    Else
                        im = CInt([iS] + d / 2)
                    End If
                End If
            Loop

            Return out
        End Function

        ''' <summary>
        ''' Draws a point marker without a text background.
        ''' </summary>
        Public Function DrawPoint(g As Graphics, pen As Pen, bounds As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xF As Double, yF As Double, text As String, font As Font) As Point
            Return DrawPoint(g, pen, bounds, xRangeCarSys, yRangeCarSys, xF, yF, text, font, Color.Transparent)
        End Function
        ''' <summary>
        ''' Draws a 4 px marker at a value position and optional text next to it; returns the pixel
        ''' position. Nothing (0,0) is returned when the Graphics or bounds are unusable, the pen is
        ''' invisible, or the position is off the drawing area.
        ''' </summary>
        Public Function DrawPoint(g As Graphics, pen As Pen, bounds As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xF As Double, yF As Double, text As String, font As Font, backGroundColor As Color) As Point

            If g Is Nothing Then Return Nothing
            If bounds.Width < 1 Then Return Nothing
            If bounds.Height < 1 Then Return Nothing

            Dim xBound As Integer = CInt(Me.GetPositionX(bounds, xRangeCarSys, xF))
            ' The OutOfRange marker and negative pixels both mean the position cannot be drawn, so
            ' no marker or text is produced.
            If xBound = OutOfRange Then Return Nothing
            If xBound < 0 Then Return Nothing

            Dim yBound As Integer = CInt(Me.GetPositionY(bounds, yRangeCarSys, yF))
            If yBound = OutOfRange Then Return Nothing
            If yBound < 0 Then Return Nothing

            Select Case pen.Color
                Case Color.Transparent, Color.Empty
                    Return Nothing
            End Select

            Dim dxp As Integer = 4
            Dim circle As Rectangle = New Rectangle(xBound - dxp / 2, yBound - dxp / 2, dxp, dxp)
            ' The pen's DashCap chooses the marker shape: Round draws a circle, Triangle draws a
            ' polyline through the bottom-left, bottom-right and top-middle of the 4 px box, and
            ' anything else draws a square.
            Select Case pen.DashCap
                Case Drawing2D.DashCap.Round
                    g.DrawEllipse(pen, circle)
                Case Drawing2D.DashCap.Triangle
                    g.DrawLines(pen,
                                New Point() {New Point(circle.Left, circle.Bottom),
                                             New Point(circle.Right, circle.Bottom),
                                             New Point(circle.Width / 2 + circle.Left, circle.Top)})
                Case Else
                    g.DrawRectangle(pen, circle)
            End Select

            If Not String.IsNullOrEmpty(text) Then
                '- Abstand
                Dim dx As Integer = 10

                Dim textSize As Size = TextRenderer.MeasureText(text, font)
                ' The text box starts at the point and is 10 px larger than the text in each
                ' direction. It is pushed back inside bounds on each axis and then cut to bounds,
                ' so the text stays on the visible chart.
                Dim textBounds As New Rectangle(xBound, yBound, textSize.Width + dx, textSize.Height + dx)

                'auf monitor position sicherstellen
                If textBounds.Left < bounds.Left Then
                    textBounds.X = bounds.Left
                ElseIf textBounds.Right > bounds.Right Then
                    textBounds.X = bounds.Right - textBounds.Width
                End If
                If textBounds.Top <= bounds.Top Then
                    textBounds.Y = bounds.Top
                ElseIf textBounds.Bottom > bounds.Bottom Then
                    textBounds.Y = bounds.Bottom - textSize.Height
                End If

                ' The cut guarantees the filled background never spills past bounds, even for text
                ' larger than the chart.
                textBounds.Intersect(bounds)

                Select Case backGroundColor
                    Case Color.Transparent, Color.Empty
                    Case Else
                        Using brush As New SolidBrush(backGroundColor)
                            g.FillRectangle(brush, textBounds)
                        End Using
                End Select

                Using _textBrush As New SolidBrush(pen.Color)
                    Using _stringFormat As New StringFormat
                        _stringFormat.Alignment = StringAlignment.Center
                        _stringFormat.LineAlignment = StringAlignment.Center
                        g.DrawString(text, font, _textBrush, textBounds, _stringFormat)
                    End Using
                End Using
            End If

            Return New Point(xBound, yBound)
        End Function

        ''' <summary>
        ''' Maps both end points to pixels and draws the line. It returns the pixel end points, or
        ''' two empty points when nothing was drawn. A line lying entirely left of, or entirely
        ''' above, the pixel origin is not drawn.
        ''' </summary>
        Public Overridable Function DrawLine(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF,
                                             x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Point()

            If g Is Nothing Then Return {New Point, New Point}
            If rect.Width < 1 Then Return {New Point, New Point}
            If rect.Height < 1 Then Return {New Point, New Point}

            Select Case pen.Color
                Case Color.Transparent, Color.Empty
                    Return {New Point, New Point}
            End Select

            Dim x1_carSys As Integer = 0
            Dim x2_carSys As Integer = 0
            Dim y1_carSys As Integer = 0
            Dim y2_carSys As Integer = 0

            x1_carSys = CInt(Me.GetPositionX(rect, xRangeCarSys, x1))
            x2_carSys = CInt(Me.GetPositionX(rect, xRangeCarSys, x2))
            y1_carSys = CInt(Me.GetPositionY(rect, yRangeCarSys, y1))
            y2_carSys = CInt(Me.GetPositionY(rect, yRangeCarSys, y2))

            ' Negative pixels on both ends mean the line lies entirely outside on that side; one
            ' end may still be negative, and GDI+ clips it.
            If x1_carSys < 0 AndAlso x2_carSys < 0 Then
                Return {New Point, New Point}
            ElseIf y1_carSys < 0 AndAlso y2_carSys < 0 Then
                Return {New Point, New Point}
            End If

            g.DrawLine(pen, x1_carSys, y1_carSys, x2_carSys, y2_carSys)

            Return {New Point(x1_carSys, y1_carSys), New Point(x2_carSys, y2_carSys)}
        End Function

        ''' <summary>
        ''' Outline of a value rectangle: goes to the private DrawZone with filled False and no
        ''' gradient.
        ''' </summary>
        Public Overridable Function DrawRectangle(g As Graphics, pen As Pen, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF) As Rectangle
            Return Me.DrawZone(g, pen, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, False, Nothing, Nothing, Drawing2D.LinearGradientMode.Horizontal, False)
        End Function
        ''' <summary>
        ''' Filled value rectangle with the given brush.
        ''' </summary>
        Public Overridable Function FillRectangle(g As Graphics, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF) As Rectangle
            Return Me.DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Drawing2D.LinearGradientMode.Horizontal, False)
        End Function
        ''' <summary>
        ''' Takes value bounds as a Rectangle: Left to Right become the x range and Top to Bottom
        ''' the y range, all in chart values.
        ''' </summary>
        Public Overridable Function FillRectangle(g As Graphics, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, rectCarSys As Rectangle) As Rectangle
            Return Me.DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, New RangeF(rectCarSys.Left, rectCarSys.Right), New RangeF(rectCarSys.Top, rectCarSys.Bottom), True, Nothing, Nothing, Drawing2D.LinearGradientMode.Horizontal, False)
        End Function

        ''' <summary>
        ''' Integer Range overloads; they go through the private Range version, which converts to
        ''' RangeF with RoundF.
        ''' </summary>
        Public Overridable Function DrawZone(g As Graphics, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As Range, yRange As Range) As Rectangle
            Return Me.DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Drawing2D.LinearGradientMode.Horizontal, False)
        End Function
        Public Overridable Function DrawZone(g As Graphics, startColor As Color, endColor As Color, linearGradientMode As Drawing2D.LinearGradientMode, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As Range, yRange As Range) As Rectangle
            Return Me.DrawZone(g, Nothing, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, startColor, endColor, linearGradientMode, True)
        End Function

        Private Function DrawZone(g As Graphics, pen As Pen, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As Range, yRange As Range,
                                    filled As Boolean, startColor As Color, endColor As Color, linearGradientMode As Drawing2D.LinearGradientMode, isGradient As Boolean) As Rectangle
            ' Range values are converted with RoundF, so integer and floating zones share one
            ' drawing path.
            Return Me.DrawZone(g, pen, brush, rect, xRangeCarSys, yRangeCarSys, xRange.RoundF, yRange.RoundF, filled, startColor, endColor, linearGradientMode, isGradient)
        End Function
        Public Overridable Function DrawZone(g As Graphics, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF) As Rectangle
            Return Me.DrawZone(g, Nothing, brush, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, Nothing, Nothing, Drawing2D.LinearGradientMode.Horizontal, False)
        End Function
        Public Overridable Function DrawZone(g As Graphics, startColor As Color, endColor As Color, linearGradientMode As Drawing2D.LinearGradientMode, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF) As Rectangle
            Return Me.DrawZone(g, Nothing, Nothing, rect, xRangeCarSys, yRangeCarSys, xRange, yRange, True, startColor, endColor, linearGradientMode, True)
        End Function
        ''' <summary>
        ''' Shared drawing core for zones. It maps the value ranges to a pixel rectangle and draws
        ''' nothing when that rectangle is empty or has zero width or height. A gradient takes
        ''' precedence over filled and outline drawing.
        ''' </summary>
        Private Function DrawZone(g As Graphics, pen As Pen, brush As Brush, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF,
                                    filled As Boolean, startColor As Color, endColor As Color, linearGradientMode As Drawing2D.LinearGradientMode, isGradient As Boolean) As Rectangle
            If g Is Nothing Then Return Nothing

            Dim rectZone As Rectangle = RangeToPixelRectangle(rect, xRangeCarSys, yRangeCarSys, xRange, yRange)
            If rectZone = EmptyRectangle Then Return rectZone
            If rectZone.Width = 0 Then Return rectZone
            If rectZone.Height = 0 Then Return rectZone

            ' LinearGradientBrush needs a rectangle of non-zero size, which the checks above
            ' guarantee.
            If isGradient Then
                Using lgb As New Drawing2D.LinearGradientBrush(rectZone, startColor, endColor, linearGradientMode)
                    g.FillRectangle(lgb, rectZone)
                End Using
                Return rectZone
            End If

            If filled Then
                g.FillRectangle(brush, rectZone)
            Else
                g.DrawRectangle(pen, rectZone)
            End If

            Return rectZone
        End Function

        ''' <summary>
        ''' Draws a logo at one of nine alignments inside rect, cut to rect, and returns where it
        ''' went. A Nothing or empty logo draws nothing and returns Rectangle.Empty.
        ''' </summary>
        Public Overridable Function DrawLogo(g As Graphics, rect As Rectangle, logo As Bitmap, align As ContentAlignment) As Rectangle
            If Not BitmapEx.IsEmptyOrNull(logo) Then
                Dim y As Integer
                Select Case align
                    Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                        y = rect.Top
                    Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                        ' Middle alignment centres vertically: Top 0, Height 100 and a 30 px logo
                        ' give y 35. Bottom alignment puts the logo's lower edge on rect.Bottom.
                        y = CInt(rect.Top + (rect.Height - logo.Height) / 2)
                    Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                        y = rect.Bottom - logo.Height
                End Select
                Dim x As Integer
                Select Case align
                    Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                        x = rect.Left
                    Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                        ' For centre alignment, with Left 0, Width 400 and logo width 80, x is
                        ' 160.
                        x = CInt(rect.Left + (rect.Width - logo.Width) / 2)
                    Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                        x = rect.Right - logo.Width
                End Select

                Dim r As Rectangle = New Rectangle(x, y, logo.Width, logo.Height)
                r.Intersect(rect)

                If r.Size <> logo.Size Then 'Bitmap außerhalb der grenze 
                    If logo.Width <= r.Width AndAlso logo.Height > r.Height Then

                        Dim d As Integer = logo.Height - r.Height
                        r.Size -= New Size(d, 0)
                        r.Location += New Point(d, 0)
                    End If
                End If

                g.DrawImage(logo, r)
                Return r
            End If
            Return Rectangle.Empty
        End Function

        ''' <summary>
        ''' Stretches an image over a value rectangle. The image is scaled to the pixel size of the
        ''' zone, not drawn at its own size.
        ''' </summary>
        Public Overridable Function DrawImage(g As Graphics, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF, image As Bitmap) As Rectangle
            If g Is Nothing Then Return Nothing
            If image Is Nothing Then Return Nothing

            Dim rectZone As Rectangle = RangeToPixelRectangle(rect, xRangeCarSys, yRangeCarSys, xRange, yRange)
            If rectZone = Nothing Then Return Nothing

            Dim diff As Double = yRangeCarSys.Diff

            g.DrawImage(image, rectZone)

            Return rectZone
        End Function

        ''' <summary>
        ''' Converts a value rectangle into a pixel rectangle. It returns Nothing when the drawing
        ''' area is empty or a chart range has zero width, since no mapping is possible then. The
        ''' sub-ranges are put in ascending order first, so callers may pass them either way.
        ''' </summary>
        Public Function RangeToPixelRectangle(rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, xRange As RangeF, yRange As RangeF) As Rectangle
            If rect.Width < 1 Then Return Nothing
            If rect.Height < 1 Then Return Nothing
            If xRangeCarSys.Diff = 0 Then Return Nothing
            If yRangeCarSys.Diff = 0 Then Return Nothing

            If xRange.Diff < 0 Then xRange.Reverse()
            If yRange.Diff < 0 Then yRange.Reverse()

            Dim xMin As Integer = 0
            Dim xMax As Integer = 0
            Dim yMin As Integer = 0
            Dim yMax As Integer = 0

            xMin = CInt(Me.GetPositionX(rect, xRangeCarSys, xRange.Min)) 'carSys
            xMax = CInt(Me.GetPositionX(rect, xRangeCarSys, xRange.Max)) 'carSys
            ' On a descending chart axis, the lower value maps to the larger pixel, so the two
            ' ends are swapped to keep xMin on the left.
            If xRangeCarSys.Diff < 0 Then
                Dim temp As Integer = xMax : xMax = xMin : xMin = temp
            End If

            yMin = CInt(Me.GetPositionY(rect, yRangeCarSys, yRange.Min)) 'carSys
            yMax = CInt(Me.GetPositionY(rect, yRangeCarSys, yRange.Max)) 'carSys
            If yRangeCarSys.Diff < 0 Then
                Dim temp As Integer = yMax : yMax = yMin : yMin = temp
            End If

            ' The top edge is yMax, the pixel of the higher value. If GetPositionY gives 90 for
            ' yRange.Min and 50 for yRange.Max, and x gives 20 and 60, the zone is (20,50,40,40).
            Dim rectZone As Rectangle = New Rectangle(xMin, yMax, Math.Abs(xMax - xMin), Math.Abs(yMin - yMax))
            rectZone = rectZone

            Return rectZone
        End Function

#End Region

#Region "Draw: Scaling, Scale"

        ''' <summary>
        ''' Draws the scale labels: one text per grid value, into the matching rectangle of
        ''' labelArray. A label too narrow for its text is widened, and the optional background is
        ''' filled first. Only labels lying fully inside carSystemBounds are drawn.
        ''' </summary>
        Public Overridable Sub DrawScaling(g As Graphics, carSystemBounds As Rectangle, axis As Axis, foreColor As Color, backColor As Color,
                            textAlign As ContentAlignment, labelArray As Rectangle(),
                            grids As Double(), gridShift As Integer, unitTodraw As String, font As Font,
                            rangeCarSys As RangeF, startDate As Date, rangeDisplayFormat As String, rangeXgridAuto As Boolean)

            Dim nowDate As Date = Nothing 'Für positiv skaliert in der CARSYS. Wird hier nicht gebraucht. Dehalb NOTHING

            If g Is Nothing Then Exit Sub
            If labelArray Is Nothing Then Exit Sub
            Select Case foreColor
                Case Color.Transparent, Color.Empty
                    Exit Sub
            End Select

            Using stringFormat As New StringFormat
                Me.AlignToStringFormat(textAlign, stringFormat)

                Using _backBrush As New SolidBrush(backColor)
                    Using _forceBrush As New SolidBrush(foreColor)

                        ' When there is one more label than grid values, the grid array is
                        ' extended by repeating its first value, so every label gets a text. ReDim
                        ' Preserve makes a new array, so the caller's grids stay unchanged.
                        If labelArray.Length = grids.Length + 1 Then 'Wenn man ein Neuelement in den grids hinzufügen, geht hier die welt unter.
                            ReDim Preserve grids(grids.Length)
                            grids(grids.Length - 1) = grids(0)
                        End If

                        For i As Integer = 0 To grids.Length - 1

                            If i < labelArray.Length Then
                                If labelArray(i) <> EmptyRectangle Then

                                    ' Rectangle.Contains with a rectangle requires full
                                    ' containment, so labels that stick out of the bounds are left
                                    ' out.
                                    If carSystemBounds.Contains(labelArray(i)) Then
                                        Dim temp As String = GetFormatted(grids(i), unitTodraw, rangeCarSys, startDate, nowDate, rangeDisplayFormat, rangeXgridAuto, grids, gridShift)
                                        Dim size_xxx As Integer = TextRenderer.MeasureText(temp, font).Width

                                        ' A label too narrow for its text is widened by the
                                        ' shortfall plus 3 px. The first label grows to the right,
                                        ' the last to the left, and others on both sides: width 40
                                        ' with text 50 gives 13 more, with the middle label moved
                                        ' 6 px left.
                                        If labelArray(i).Width < size_xxx Then
                                            Dim dx As Integer = size_xxx - labelArray(i).Width + 3
                                            Dim d As Integer

                                            If i = 0 Then
                                                d = 0
                                            ElseIf i = grids.Length - 1 Then
                                                d = dx * -1
                                            Else
                                                d = CInt(dx * -1 / 2)
                                            End If

                                            ' labelArray is changed in place, so the caller's
                                            ' array keeps the widened rectangles.
                                            labelArray(i).Location += New Point(d, 0)
                                            labelArray(i).Width += dx
                                        End If

                                        Select Case backColor
                                            Case Color.Empty, Color.Transparent
                                            Case Else
                                                g.FillRectangle(_backBrush, labelArray(i)) 'Background beschriftung
                                        End Select

                                        g.DrawString(temp, font, _forceBrush, labelArray(i), stringFormat) 'Beschritung

                                    End If

                                End If
                            End If
                        Next
                    End Using
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Focus rectangle between two points already in pixels; no mapping range is needed.
        ''' </summary>
        Public Overridable Function DrawZoomPxl(g As Graphics, p1 As Point, p2 As Point, foreColor As Color, backColor As Color) As Rectangle
            Return Me.DrawMouseRect(g, Nothing, Nothing, Nothing, New OsiPointF(p1.X, p1.Y), New OsiPointF(p2.X, p2.Y), foreColor, backColor, True)
        End Function

        ''' <summary>
        ''' Focus rectangle between two points in chart values; they are mapped with rect and the
        ''' ranges first.
        ''' </summary>
        Public Overridable Function DrawZoomNet(g As Graphics, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, p1 As OsiPointF, p2 As OsiPointF, foreColor As Color, backColor As Color) As Rectangle
            Return Me.DrawMouseRect(g, rect, xRangeCarSys, yRangeCarSys, p1, p2, foreColor, backColor, False)
        End Function

        ''' <summary>
        ''' Draws a dotted focus rectangle between two points and returns it. Equal points, or any
        ''' OutOfRange coordinate from GetMousePoint, return Nothing without drawing.
        ''' </summary>
        Protected Overridable Function DrawMouseRect(g As Graphics, rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, p1 As OsiPointF, p2 As OsiPointF, foreColor As Color, backColor As Color, pointsUnitIsInPixel As Boolean) As Rectangle
            If p1 = p2 Then Return Nothing
            If p1.X = OutOfRange Then Return Nothing
            If p1.Y = OutOfRange Then Return Nothing
            If p2.X = OutOfRange Then Return Nothing
            If p2.Y = OutOfRange Then Return Nothing

            Dim pt1 As Point : Dim pt2 As Point
            If Not pointsUnitIsInPixel Then
                pt1 = MousePointToPosition(rect, xRangeCarSys, yRangeCarSys, p1)
                pt2 = MousePointToPosition(rect, xRangeCarSys, yRangeCarSys, p2)
            Else
                pt1 = New Point(CInt(p1.X), CInt(p1.Y))
                pt2 = New Point(CInt(p2.X), CInt(p2.Y))
            End If

            ' The points may come in any order, so the rectangle is built from them with
            ' Basics.GetNormalizedRectangle before drawing.
            Dim r As Rectangle = Basics.GetNormalizedRectangle(pt1, pt2)
            ControlPaint.DrawFocusRectangle(g, r, foreColor, backColor)
            Return r
        End Function

        ''' <summary>
        ''' Chart value to pixel point, using the same mapping as every drawing method, limit ranges
        ''' included.
        ''' </summary>
        Public Overridable Function MousePointToPosition(rect As Rectangle, xRangeCarSys As RangeF, yRangeCarSys As RangeF, pointF As OsiPointF) As Point
            Return New Point(CInt(Me.GetPositionX(rect, xRangeCarSys, pointF.X)), CInt(Me.GetPositionY(rect, yRangeCarSys, pointF.Y)))
        End Function

        ''' <summary>
        ''' Splits a ContentAlignment into StringFormat settings: Top, Middle and Bottom set
        ''' LineAlignment to Near, Center and Far; Left, Center and Right set Alignment the same
        ''' way. TopRight gives Near and Far.
        ''' </summary>
        Public Overridable Sub AlignToStringFormat(textAlign As ContentAlignment, stringFormat As StringFormat)
            Select Case textAlign
                Case ContentAlignment.TopCenter, ContentAlignment.TopLeft, ContentAlignment.TopRight
                    stringFormat.LineAlignment = StringAlignment.Near
                Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                    stringFormat.LineAlignment = StringAlignment.Center
                Case ContentAlignment.BottomCenter, ContentAlignment.BottomLeft, ContentAlignment.BottomRight
                    stringFormat.LineAlignment = StringAlignment.Far
            End Select
            Select Case textAlign
                Case ContentAlignment.BottomCenter, ContentAlignment.TopCenter, ContentAlignment.MiddleCenter
                    stringFormat.Alignment = StringAlignment.Center
                Case ContentAlignment.BottomRight, ContentAlignment.TopRight, ContentAlignment.MiddleRight
                    stringFormat.Alignment = StringAlignment.Far
                Case ContentAlignment.BottomLeft, ContentAlignment.TopLeft, ContentAlignment.MiddleLeft
                    stringFormat.Alignment = StringAlignment.Near
            End Select
        End Sub

        ''' <summary>
        ''' Draws tick rectangles with one pen. A transparent or empty colour draws nothing, and
        ''' empty rectangles are skipped.
        ''' </summary>
        Public Overridable Sub DrawTicks(g As Graphics, color As Color, tickArray As Rectangle())
            If g Is Nothing Then Exit Sub
            If tickArray Is Nothing Then Exit Sub
            If tickArray.Length = 0 Then Exit Sub

            Select Case color
                Case Color.Transparent, Color.Empty

                Case Else
                    Dim _Empty As New Rectangle

                    Using _generalPen As New Pen(color)

                        For i As Integer = 0 To tickArray.Length - 1
                            If tickArray(i) <> _Empty Then

                                Select Case color
                                    Case Color.Empty, Color.Transparent
                                    Case Else

                                        If tickArray(i).Width <= 0 AndAlso tickArray(i).Height <= 0 Then Continue For

                                        ' One-pixel-wide rectangles are drawn as a vertical line
                                        ' from Top to Bottom, and one-pixel-high ones as a
                                        ' horizontal line; this is how GetTicks encodes ticks and
                                        ' frame lines. Anything larger is drawn as an outline.
                                        If tickArray(i).Width <= 1 Then
                                            With tickArray(i)
                                                g.DrawLine(_generalPen, .Left, .Top, .Left, .Bottom)
                                            End With
                                        ElseIf tickArray(i).Height <= 1 Then
                                            With tickArray(i)
                                                g.DrawLine(_generalPen, .Left, .Top, .Right, .Top)
                                            End With
                                        Else
                                            g.DrawRectangle(_generalPen, tickArray(i))
                                        End If
                                End Select
                            End If
                        Next
                    End Using
            End Select
        End Sub

#End Region

#Region "Dispose radio Options"

#Region "Interfaces"
#Region "IDisposable: Properties"
        ''' <summary>
        ''' True once Dispose has run; the mapping and drawing methods must not be used after that.
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean Implements INTERFACEs.IDisposableEx.IsDisposed
            <System.Diagnostics.DebuggerNonUserCode()>
            Get
                Return _IsDisposed
            End Get
        End Property
#End Region
#Region "IDisposable: Methods"

        ''' <summary>
        ''' Releases the pixel buffer, both linear equation objects and the cached StringFormat, but
        ''' only on the first call and only when disposing is True.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me._IsDisposed Then
                If disposing Then
                    Me._drawPoints_outputPixelPointArray = Nothing

                    Me._linearEqX = Nothing
                    Me._LinearEqY = Nothing

                    If Me._flagTextStringFormat IsNot Nothing Then Me._flagTextStringFormat.Dispose() : Me._flagTextStringFormat = Nothing

                End If

                ' Add code here to release the unmanaged resource.
            End If

            ' The flag is set even when disposing is False, so a later Dispose(True) does not
            ' release anything.
            Me._IsDisposed = True
        End Sub

        ''' <summary>
        ''' You will see this at every class wich implements IDisposable.
        ''' </summary>
        Public Overloads Sub Dispose() Implements INTERFACEs.IDisposableEx.Dispose 'Implement IDisposable.
            ' Runs the shared release path with disposing True and removes the object from the
            ' finalization queue.
            Me.Dispose(True)
            'Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

#End Region

    End Class
End Namespace
