' Turns two corner points into a rectangle with non-negative width and height, in integer,
' floating-point and OsiPointF forms, and draws a string rotated about a start point. The Point
' and PointF overloads forward to the coordinate overloads, which order each axis before building
' the rectangle. DrawRotatedString measures the text and shifts the drawing origin by the rotated
' text's extent, so the rotated text's bounding box starts at the given point. It then rotates and
' draws around that shifted origin.
#Region "Imports"

Imports DALDATOR.Core.Structures
Imports System.Drawing.Drawing2D

#End Region 'Imports

Namespace Classes

    '''<summary>
    ''' Basisklasse welche Functionen-Collection für Rectanglen erhält
    ''' </summary>
    Public Class DrawingEx

#Region "Methods"

#Region "Rectangle GetNormalizedRect(..)"

        '''<summary>
        ''' Returns a normalized rectangle based on the specified points.  The rectangle returned
        ''' has positive width and height dimensions.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(p1 As Point, p2 As Point) As Rectangle
            Return GetNormalizedRectangle(p1.X, p1.Y, p2.X, p2.Y)
        End Function

        ''' <summary>
        ''' Swaps values so that x1 &lt;= x2 and y1 &lt;= y2. Both end coordinates count as inside,
        ''' so the width is x2-x1+1. Points (5,8) and (2,3) give X=2, Y=3, Width=4, Height=6, and
        ''' two equal points give a 1x1 rectangle.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer) As Rectangle
            Dim nr As Rectangle
            If x2 < x1 Then
                Dim t As Integer = x2
                x2 = x1
                x1 = t
            End If
            If y2 < y1 Then
                Dim t As Integer = y2
                y2 = y1
                y1 = t
            End If
            nr = New Rectangle(x1, y1, x2 - x1 + 1, y2 - y1 + 1)
            Return nr
        End Function

        ''' <summary>
        ''' Widens to Double only to reach the Double overload, which narrows back to Single when it
        ''' builds the RectangleF.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(p1 As PointF, p2 As PointF) As RectangleF
            Return GetNormalizedRectangle(CDbl(p1.X), CDbl(p1.Y), CDbl(p2.X), CDbl(p2.Y))
        End Function

        ''' <summary>
        ''' Uses the same ordering and +1 rule as the integer overload, adding the 1 in Double
        ''' before the cast to Single. For example, (0.5,0) to (2,1) gives X=0.5, Width=2.5,
        ''' Height=2.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As RectangleF
            Dim nr As RectangleF
            If x2 < x1 Then
                Dim t As Double = x2
                x2 = x1
                x1 = t
            End If
            If y2 < y1 Then
                Dim t As Double = y2
                y2 = y1
                y1 = t
            End If
            nr = New RectangleF(CSng(x1), CSng(y1), CSng(x2 - x1 + 1), CSng(y2 - y1 + 1))
            Return nr
        End Function

        ''' <summary>
        ''' Orders each axis like the other overloads, then builds the RectangleF with the same +1
        ''' width and height.
        ''' </summary>
        Public Shared Function GetNormalizedRectangle(p1 As OsiPointF, p2 As OsiPointF) As RectangleF
            Dim nr As RectangleF

            Dim t As OsiPointF
            If p2.X < p1.X Then
                t.X = p2.X
                p2.X = p1.X
                p1.X = t.X
            End If
            If p2.Y < p1.Y Then
                t.Y = p2.Y
                p2.Y = p1.Y
                p1.Y = t.Y
            End If
            nr = New RectangleF(CSng(p1.X), p1.Y, CSng(p2.X - p1.X + 1), p2.Y - p1.Y + 1)
            Return nr
        End Function

#End Region 'Rectangle GetNormalizedRect(..)

#Region "Point DrawRotatedString(..)"

        Public Shared Function DrawRotatedString(g As Graphics, str As String, sFont As Font, sLocation As Point, sForeColor As Brush, sAngle As Integer) As Point
            '' Adjust for Negative Angle:
            sAngle = sAngle Mod 360
            ' Mod keeps the sign of the dividend, so -90 Mod 360 is -90 and becomes 270, while 720
            ' becomes 0. The angle therefore always lies in 0..359, and Case 271 To 360 in
            ' practice covers 271..359.
            If sAngle < 0 Then
                sAngle = 360 - Math.Abs(sAngle)
            End If

            '' Measure String Size:
            Dim sSize As SizeF = g.MeasureString(str, sFont)
            Dim dx As Integer = 0
            Dim dy As Integer = 0
            ' Both are ratios in 0..1, not angles: r is |sin(angle)| and c is |cos(angle)|. At 90 degrees
            ' r=1 and c=0.
            Dim rInDegrees As Double = Math.Abs(Math.Sin(sAngle * Math.PI / 180))
            Dim cInDegrees As Double = Math.Abs(Math.Cos(sAngle * Math.PI / 180))

            '' Adjust Angle:
            Select Case sAngle
                ' Each quadrant shifts the origin by the parts of the rotated text that would fall
                ' left of or above it. For text measuring 100x20: at 90 degrees dx=20 and dy=0, at
                ' 180 dx=100 and dy=20, at 270 dx=0 and dy=100. CType rounds each value to the
                ' nearest integer.
                Case 0 To 90
                    dx = CType((sSize.Height * rInDegrees), Integer)
                    dy = 0
                    Exit Select
                Case 91 To 180
                    dx = CType(((sSize.Height * rInDegrees) + (sSize.Width * cInDegrees)), Integer)
                    dy = CType(sSize.Height * cInDegrees, Integer)
                    Exit Select
                Case 181 To 270
                    dx = CType((sSize.Width * cInDegrees), Integer)
                    dy = CType(((sSize.Height * cInDegrees) + (sSize.Width * rInDegrees)), Integer)
                    Exit Select
                Case 271 To 360
                    dx = 0
                    dy = CType((sSize.Width * rInDegrees), Integer)
                    Exit Select
            End Select

            '' Adjust StartLocation
            sLocation.X += dx
            sLocation.Y += dy

            '' Generate Output
            g.TranslateTransform(sLocation.X, sLocation.Y)
            g.RotateTransform(sAngle)
            g.DrawString(str, sFont, sForeColor, 0.0F, 0.0F)
            ' ResetTransform sets the world transform to identity, so any transform g carried
            ' before the call is not restored afterwards.
            g.ResetTransform()

            '' Return Actually StartLocation:
            Return sLocation
        End Function

#End Region 'Point DrawRotatedString(..)

#End Region 'Methods

    End Class

End Namespace 'Classes
