' Defines spot shapes that tell whether a pixel lies inside them or on their border. RectangleEx
' wraps a System.Drawing.Rectangle, whose Right and Bottom are one past the last pixel, and moves
' or resizes it by building a new value. CircelEx keeps that bounding rectangle but replaces
' Contains and IsEdge with a rounded distance test from its middle. It uses the width as the
' diameter.
Namespace Classes

    Partial Public Class RectangleEx
        Implements INTERFACEs.ISpotFigure

#Region " Members "

        ''' <summary>
        ''' Rectangle is a value type. SetLocation and SetSize build a new one that keeps the size
        ''' or the position of the old.
        ''' </summary>
        Private _vRectangle As Rectangle

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal hight As Integer)
            _vRectangle = New Rectangle(x, y, width, hight)
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Moves the rectangle; its width and height stay.
        ''' </summary>
        Public Overridable Sub SetLocation(ByVal x As Integer, ByVal y As Integer) Implements INTERFACEs.ISpotFigure.SetLocation
            Me._vRectangle = New Rectangle(x, y, _vRectangle.Width, _vRectangle.Height)
        End Sub

        ''' <summary>
        ''' Resizes the rectangle; its position stays.
        ''' </summary>
        Public Overridable Sub SetSize(ByVal width As Integer, ByVal height As Integer) Implements INTERFACEs.ISpotFigure.SetSize
            Me._vRectangle = New Rectangle(_vRectangle.X, _vRectangle.Y, width, height)
        End Sub

        ''' <summary>
        ''' Follows Rectangle.Contains: X &lt;= x &lt; X+Width and Y &lt;= y &lt; Y+Height, so a
        ''' rectangle of zero width or height contains no point.
        ''' </summary>
        Public Overridable Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean Implements INTERFACEs.ISpotFigure.Contains
            Return _vRectangle.Contains(x, y)
        End Function

        ''' <summary>
        ''' Edge pixels are the first and last column and row inside the rectangle, because Right
        ''' and Bottom are exclusive. For a rectangle at (2,3) of size 4x3, Right and Bottom are
        ''' both 6. So (5,4) is an edge pixel and (3,4) is not.
        ''' </summary>
        Public Overridable Function IsEdge(ByVal vPixelX As Integer, ByVal vPixelY As Integer) As Boolean Implements INTERFACEs.ISpotFigure.IsEdge
            Dim vIsEdgeX = (vPixelX = Me.Left OrElse vPixelX = Me.Right - 1) AndAlso vPixelY >= Me.Top AndAlso vPixelY < Me.Bottom
            Dim vIsEdgeY = (vPixelY = Me.Top OrElse vPixelY = Me.Bottom - 1) AndAlso vPixelX >= Me.Left AndAlso vPixelX < Me.Right
            ' Each axis is tested together with the other axis's range, so a point outside the
            ' rectangle is not reported as edge.
            Return vIsEdgeX OrElse vIsEdgeY
        End Function

#End Region

#Region " Properties "

        Public Overridable ReadOnly Property Bottom() As Integer Implements INTERFACEs.ISpotFigure.Bottom
            Get
                Return Me._vRectangle.Bottom
            End Get
        End Property

        Public Overridable ReadOnly Property Figure() As Enums.SpotFigure Implements INTERFACEs.ISpotFigure.Figure
            Get
                Return Enums.SpotFigure.Rect
            End Get
        End Property

        Public Overridable ReadOnly Property Left() As Integer Implements INTERFACEs.ISpotFigure.Left
            Get
                Return Me._vRectangle.Left
            End Get
        End Property

        Public Overridable ReadOnly Property Right() As Integer Implements INTERFACEs.ISpotFigure.Right
            Get
                Return Me._vRectangle.Right()
            End Get
        End Property

        Public Overridable ReadOnly Property Top() As Integer Implements INTERFACEs.ISpotFigure.Top
            Get
                Return Me._vRectangle.Top
            End Get
        End Property

        Public Overridable ReadOnly Property X() As Integer Implements INTERFACEs.ISpotFigure.X
            Get
                Return Me._vRectangle.X
            End Get
        End Property

        Public Overridable ReadOnly Property Y() As Integer Implements INTERFACEs.ISpotFigure.Y
            Get
                Return Me._vRectangle.Y
            End Get
        End Property

        Public Overridable ReadOnly Property Location() As Point Implements INTERFACEs.ISpotFigure.Location
            Get
                Return Me._vRectangle.Location
            End Get
        End Property

        Public Overridable ReadOnly Property Size() As Size Implements INTERFACEs.ISpotFigure.Size
            Get
                Return Me._vRectangle.Size
            End Get
        End Property

        Public Overridable ReadOnly Property Height() As Integer Implements INTERFACEs.ISpotFigure.Height
            Get
                Return Me._vRectangle.Height
            End Get
        End Property

        Public Overridable ReadOnly Property Width() As Integer Implements INTERFACEs.ISpotFigure.Width
            Get
                Return Me._vRectangle.Width
            End Get
        End Property

        ''' <summary>
        ''' A rectangle has no diameter; the getter hands a "Not supported" exception to
        ''' ExceptionEx.Throw.
        ''' </summary>
        Public Overridable ReadOnly Property Diameter() As Integer Implements INTERFACEs.ISpotFigure.Diameter
            Get
                Dim vErr As New Exception("Not supported")
                ExceptionEx.Throw(vErr)
                Return 0
            End Get
        End Property

#End Region

    End Class

    Public Class CircelEx
        Inherits RectangleEx

#Region " Constructor "
        Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal hight As Integer)
            MyBase.New(x, y, width, hight)
        End Sub
#End Region

#Region " Methods "

        Public Overrides Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean
            Return CheckPoint(x, y, True)
        End Function

        Public Overrides Function IsEdge(ByVal x As Integer, ByVal y As Integer) As Boolean
            Return CheckPoint(x, y, False)
        End Function

        ''' <summary>
        ''' The middle and the distance are computed as Double and rounded to even when assigned to
        ''' Integer. Example, a 5x5 box at (10,10): Width/2 is 2.5, which rounds to 2. This gives
        ''' middle (12,12), radius 2 and odd width.
        ''' </summary>
        Private Function CheckPoint(ByVal x As Integer, ByVal y As Integer, ByVal vIsFilled As Boolean) As Boolean

            Const vIsFilledEdge As Boolean = True
            Const vRadiusOffsetEdge As Integer = 1                  'Otherwise we color the frame edge wrong

            Dim vCircle_Middle_X As Integer
            Dim vCircle_Middle_Y As Integer
            Dim vCircle_Radius As Integer
            Dim vModulo As Integer
            Dim vCalc As Integer

            'Get Middle
            vCircle_Middle_X = (Me.Width / 2) + Me.X
            ' The vertical middle uses Height, but the radius uses only Width. A box that is not
            ' square therefore gives a circle as wide as the box, centered in its height.
            vCircle_Middle_Y = (Me.Height / 2) + Me.Y

            'Get Radius
            vCircle_Radius = Me.Width / 2

            'Get Modulo (2er Rest)
            vModulo = Me.Width Mod 2

            'Calculate Distance to Circle-Middle
            vCalc = 0

            '-----------Spotsize Bug-----------
            If vIsFilled = False Then
                '---------------
                ' IsEdge
                '---------------
                Select Case vModulo
                    Case 0
                        ' Even width, edge test: rounded distance plus one must equal the radius.
                        ' For a 4x4 box at (0,0), the middle is (2,2) and the radius 2. Then (3,2)
                        ' gives 1+1 = 2 and is an edge pixel, while (2,0) gives 2+1 = 3 and is
                        ' not.
                        vCalc = Math.Sqrt(((x - vCircle_Middle_X) ^ 2) + ((y - vCircle_Middle_Y) ^ 2)) + vRadiusOffsetEdge
                    Case 1
                        ' Odd width adds a further 1 on top of the edge offset before comparing.
                        vCalc = Math.Sqrt(((x - vCircle_Middle_X) ^ 2) + ((y - vCircle_Middle_Y) ^ 2)) + 1 + vRadiusOffsetEdge
                End Select

                Return (vCalc = vCircle_Radius)
            ElseIf vIsFilled = vIsFilledEdge Then
                '---------------
                ' Contains
                '---------------
                Select Case vModulo
                    Case 0
                        ' Filled test: rounded distance below the radius. In the 4x4 box, (1,1)
                        ' gives the square root of 2, rounded to 1, so it is inside; it is also an
                        ' edge pixel by the test above.
                        vCalc = Math.Sqrt(((x - vCircle_Middle_X) ^ 2) + ((y - vCircle_Middle_Y) ^ 2))
                    Case 1
                        ' Odd width adds 1 to the distance. In the 5x5 example the middle (12,12)
                        ' gives 1 < 2 and is inside, while (13,12) gives 2 and is not.
                        vCalc = Math.Sqrt(((x - vCircle_Middle_X) ^ 2) + ((y - vCircle_Middle_Y) ^ 2)) + 1
                End Select

                Return (vCalc < vCircle_Radius)
            Else
                Return False
            End If
            '-----------Spotsize Bug-----------

        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' Height plays no part in the diameter.
        ''' </summary>
        Public Overrides ReadOnly Property Diameter() As Integer
            Get
                Return MyBase.Width
            End Get
        End Property

#End Region

    End Class

End Namespace
