' Declares members only. Implementers turn Double car-system coordinates into drawing calls and
' return the resulting Point, Point() or Rectangle values to the caller.
Imports DALDATOR.Core.Structures

Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' Drawing in car-system coordinates (points, lines, rectangles, grids) on a car-system control.
    ''' </summary>
    Public Interface IDrawArea
        Property ForeColor() As Color
        Property Font() As Font
        Property Text() As String
        Sub PerformLanguageChanged()

        ''' <summary>
        ''' Overloads without a Pen or Brush leave the pen or brush to the implementation; the
        ''' rectangle and grid members follow the same pattern.
        ''' </summary>
        Function DrawPoints(ByVal pointArray As STpoint()) As Point()
        Function DrawPoints(ByVal pointArray As STpoint(), ByVal pen As Pen) As Point()
        Function DrawPoint(ByVal x As Double, ByVal y As Double) As Point
        Function DrawPoint(ByVal x As Double, ByVal y As Double, ByVal text As String) As Point
        Function DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Point()
        ''' <summary>
        ''' A rectangle comes either from an X and a Y RangeF or, for filling, from a ready
        ''' Rectangle.
        ''' </summary>
        Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle
        Function DrawRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal drawPen As Pen) As Rectangle
        Function FillRectangle(ByVal rect As Rectangle) As Rectangle
        Function FillRectangle(ByVal rect As Rectangle, ByVal brush As Brush) As Rectangle
        Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF) As Rectangle
        Function FillRectangle(ByVal xRange As RangeF, ByVal yRange As RangeF, ByVal brush As Brush) As Rectangle

        Sub DrawGrids()
        Sub DrawGrids(ByVal drawPen As Pen)
        ''' <summary>
        ''' This overload takes the X grid positions directly, such as those GetGridsX returns.
        ''' </summary>
        Sub DrawGrids(ByVal gridsX() As Double, ByVal drawPen As Pen)
        Function GetGridsX() As Double()
        ''' <summary>
        ''' Grid positions come with or without a user step; GetGridX and GetGridY each return a
        ''' single Double.
        ''' </summary>
        Function GetGridsX(ByVal griduserStep As Double) As Double()
        Function GetGridsY() As Double()
        Function GetGridsY(ByVal griduserStep As Double) As Double()
        Function GetGridX() As Double
        Function GetGridY() As Double
    End Interface

End Namespace
