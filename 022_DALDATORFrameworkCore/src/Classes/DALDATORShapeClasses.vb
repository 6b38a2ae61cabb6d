Imports System.Drawing
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
    ''' <summary>
    ''' Bildet die rechteckige bzw. qudratische Figur eines Pixel ab.
    ''' </summary>
    Public Class RectangleEx
        Implements INTERFACEs.ISpotFigure

        Private _vRectangle As Rectangle

#Region "CONSTRUCTOR & DESTRUCTOR"
        ''' <summary>
        ''' Initialisiert eine neue Rechteck1-Instanz aus den angegebenen Koordinaten sowie der Höhe und Breite.
        ''' </summary>
        ''' <param name="x">Die x-Koordinate der linken oberen Ecke des Rechtecks.</param>
        ''' <param name="y">Die y-Koordinate der linken oberen Ecke des Rechtecks.</param>
        ''' <param name="width">Die Breite des Rechtecks.</param>
        ''' <param name="hight">Die Höhe des Rechtecks.</param>
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal hight As Integer)
            _vRectangle = New Rectangle(x, y, width, hight)
        End Sub
#End Region

#Region "PUBLIC METHODs"
        ''' <summary>
        ''' Ermöglicht das Setzen der Koordinaten eines <see cref="Rectangle">Rectangle1</see>-Objekts auf die angegebenen Werte.
        ''' </summary>
        ''' <param name="x">Die x-Koordinate der linken oberen Ecke des Rechtecks.</param>
        ''' <param name="y">Die y-Koordinate der linken oberen Ecke des Rechtecks.</param>
        ''' <remarks>Die Höhe und Breite des neuen Rechtecks bleibt erhalten</remarks>
        Public Overridable Sub SetLocation(ByVal x As Integer, ByVal y As Integer) Implements INTERFACEs.ISpotFigure.SetLocation
            Me._vRectangle = New Rectangle(x, y, _vRectangle.Width, _vRectangle.Height)
        End Sub
        ''' <summary>
        ''' Ermöglicht das Setzen der Größe eines Rectangle1-Objekts auf den angegebenen Wert.
        ''' </summary>
        ''' <param name="width">Die Breite des Rechtecks.</param>
        ''' <param name="height">Die Höhe des Rechtecks.</param>
        ''' <remarks>Die Position des Rechtecks bleibt erhalten</remarks>
        Public Overridable Sub SetSize(ByVal width As Integer, ByVal height As Integer) Implements INTERFACEs.ISpotFigure.SetSize
            Me._vRectangle = New Rectangle(_vRectangle.X, _vRectangle.Y, width, height)
        End Sub
        ''' <summary>
        ''' Ermöglicht die Bestimmung, ob sich Inhalte im Rechteck1 befinden.
        ''' </summary>
        ''' <param name="x">Die x-Koordinate des zu prüfenden Punkts.</param>
        ''' <param name="y">Die y-Koordinate des zu prüfenden Punkts.</param>
        ''' <returns>True wenn Rechteck1 den angegebenen Punkt enthält, andernfalls False.</returns>
        Public Overridable Function Contains(x As Integer, y As Integer) As Boolean Implements INTERFACEs.ISpotFigure.Contains

            Return _vRectangle.Contains(x, y)

        End Function
        ''' <summary>
        ''' Ermöglicht die Bestimmung, ob sich ein Punkt auf der Umrandung des Rechtecks befindet.
        ''' </summary>
        ''' <param name="vPixelX">Die x-Koordinate des zu prüfenden Punkts.</param>
        ''' <param name="vPixelY">Die y-Koordinate des zu prüfenden Punkts.</param>
        ''' <returns>True wenn Rechteck1 sich auf der Umrandung befidet, andernfalls False.</returns>
        Public Overridable Function IsEdge(ByVal vPixelX As Integer, ByVal vPixelY As Integer) As Boolean Implements INTERFACEs.ISpotFigure.IsEdge
            If (vPixelX = Left OrElse vPixelX = Right - 1) AndAlso vPixelY >= Top AndAlso vPixelY < Bottom Then Return True
            If (vPixelY = Top OrElse vPixelY = Bottom - 1) AndAlso vPixelX >= Left AndAlso vPixelX < Right Then Return True
            Return False
        End Function
#End Region

#Region "PUBLIC PROPERTYs"
        Public Overridable ReadOnly Property Bottom As Integer Implements INTERFACEs.ISpotFigure.Bottom
            Get
                Return _vRectangle.Bottom
            End Get
        End Property
        Public Overridable ReadOnly Property Figure As Enums.SpotFigure Implements INTERFACEs.ISpotFigure.Figure
            Get
                Return Enums.SpotFigure.Rect
            End Get
        End Property
        Public Overridable ReadOnly Property Left As Integer Implements INTERFACEs.ISpotFigure.Left
            Get
                Return _vRectangle.Left
            End Get
        End Property
        Public Overridable ReadOnly Property Right As Integer Implements INTERFACEs.ISpotFigure.Right
            Get
                Return _vRectangle.Right
            End Get
        End Property
        Public Overridable ReadOnly Property Top As Integer Implements INTERFACEs.ISpotFigure.Top
            Get
                Return _vRectangle.Top
            End Get
        End Property
        ''' <summary>
        ''' Ruft die X-Koordinate der linken oberen Ecke dieses <see cref="RectangleEx">Rectangle1</see>-Objekts ab.
        ''' </summary>
        Public Overridable ReadOnly Property X As Integer Implements INTERFACEs.ISpotFigure.X
            Get
                Return _vRectangle.X
            End Get
        End Property
        ''' <summary>
        ''' Ruft die Y-Koordinate der linken oberen Ecke von Rectangle1 ab.
        ''' </summary>
        ''' <returns>Die Y-Koordinate der linken oberen Ecke von Rectangle1.</returns>
        Public Overridable ReadOnly Property Y As Integer Implements INTERFACEs.ISpotFigure.Y
            Get
                Return _vRectangle.Y
            End Get
        End Property
        ''' <summary>
        ''' Ruft die Position der linken oberen Ecke des <see cref="RectangleEx">Rectangle1</see>-Objekts ab.
        ''' </summary>
        ''' <returns>Die <see cref="Point">Point</see>, die die überepositionen für die linke obere Ecke dieses Rechtecks darstellt.</returns>
        Public Overridable ReadOnly Property Location As Point Implements INTERFACEs.ISpotFigure.Location
            Get
                Return _vRectangle.Location
            End Get
        End Property
        ''' <summary>
        ''' Ruft die Größe eines Rectangle1-Objekts ab.
        ''' </summary>
        ''' <returns>Ein <see cref="Size">Size</see>, das die Höhe und Breite dieses Objekts darstellt.</returns>
        Public Overridable ReadOnly Property Size As Size Implements INTERFACEs.ISpotFigure.Size
            Get
                Return _vRectangle.Size
            End Get
        End Property
        ''' <summary>
        ''' Ruft die Höhe eines Rectangle1-Objekts ab.
        ''' </summary>
        ''' <returns>Die Höhe, in Pixel.</returns>
        Public Overridable ReadOnly Property Height As Integer Implements INTERFACEs.ISpotFigure.Height
            Get
                Return _vRectangle.Height
            End Get
        End Property
        ''' <summary>
        ''' Ruft die breite eines Rectangle1-Objekts ab.
        ''' </summary>
        ''' <returns>Die Breite, in Pixel.</returns>
        Public Overridable ReadOnly Property Width As Integer Implements INTERFACEs.ISpotFigure.Width
            Get
                Return _vRectangle.Width
            End Get
        End Property
        ''' <summary>
        ''' Not supported for RectangkeEx
        ''' </summary>
        Public Overridable ReadOnly Property Diameter As Integer Implements INTERFACEs.ISpotFigure.Diameter
            Get
                Dim vException As Exception = New Exception("Not supported")
                ExceptionEx.Throw(vException)
                Return 0
            End Get
        End Property
#End Region
    End Class


    Public Class CircelEx
        Inherits RectangleEx

        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal hight As Integer)
            MyBase.New(x, y, width, hight)
        End Sub

        Public Overrides Function Contains(x As Integer, y As Integer) As Boolean
            Return CheckPoint(x, y, True)
        End Function

        Public Overrides Function IsEdge(x As Integer, y As Integer) As Boolean
            Return CheckPoint(x, y, False)
        End Function

        Private Function CheckPoint(ByVal x As Integer, ByVal y As Integer, ByVal vIsFilled As Boolean) As Boolean

            ' Aus der Formel x²+y²=r² (Kreis um Mittelpunkt) abgeleitet
            Dim vOK As Boolean = True
            Dim vCenterX As Integer = (Width / 2) + Me.X
            Dim vCenterY As Integer = (Height / 2) + Me.Y
            Dim vRadius As Integer = Width / 2
            Dim vRest As Integer = Width Mod 2
            Dim vMulti As Integer = 0

            Select Case vIsFilled
                Case False ' Edge
                    Select Case vRest
                        Case 0
                            vMulti = Math.Sqrt((x - vCenterX) ^ 2 + (y - vCenterY) ^ 2) + 1
                        Case 1
                            vMulti = Math.Sqrt((x - vCenterX) ^ 2 + (y - vCenterY) ^ 2) + 2
                    End Select
                    Return vMulti = vRadius


                Case True
                    Select Case vRest
                        Case 0
                            vMulti = Math.Sqrt((x - vCenterX) ^ 2 + (y - vCenterY) ^ 2)
                        Case 1
                            vMulti = Math.Sqrt((x - vCenterX) ^ 2 + (y - vCenterY) ^ 2) + 1
                    End Select

                    Return vMulti < vRadius

            End Select
            Return False


        End Function

        Public Overrides ReadOnly Property Diameter As Integer

            Get
                Return MyBase.Width
            End Get

        End Property
    End Class



End Namespace
