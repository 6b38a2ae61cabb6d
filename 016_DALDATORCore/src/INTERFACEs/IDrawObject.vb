' Declares the contract for a single drawable shape. It covers hit testing and selection handles,
' moving and resizing, drawing, building pixel arrays for a bitmap, and saving into a
' SerializationInfo under an order number. Handles are addressed by an integer number that links
' GetHandleCursor, GetHandleLocation, GetHandleRectangle and MoveHandleTo. The interface inherits
' IDisposableEx and IReadOnly and declares Dispose next to an _EDisposed event and an IsDisposed
' flag.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    Public Interface IDrawObject
        Inherits IDisposableEx, IReadOnly

#Region "Interfaces"

#Region "Selection Handles"

        Function GetHandleCursor(ByVal vHandleNr As Integer) As Cursor

        Function GetHandleLocation(ByVal vHandleNr As Integer) As Point

        Function GetHandleRectangle(ByVal vHandleNr As Integer) As Rectangle

        Function HitTest(ByVal vPoint As Point) As Integer

#End Region

#Region "Methods"

        Function IntersectsWith(ByVal vRectangle As Rectangle) As Boolean

        Function PointInObject(ByVal vPoint As Point) As Boolean

        ''' <summary>
        ''' The two PointInObject overloads accept either a Point or separate coordinates.
        ''' </summary>
        Function PointInObject(ByVal x As Integer, ByVal y As Integer) As Boolean

        Function ToString() As String

#End Region

#End Region

#Region "Bibliothek"

        ''' <summary>
        ''' The bitmap size and row-order flag passed here correspond to the read-only BitmapSize
        ''' and BottomTop properties below.
        ''' </summary>
        Function CreatePixelArrays(ByVal vBitmapSize As Size, ByVal vBottomTop As Boolean) As Boolean

        Sub Normalize()

        ''' <summary>
        ''' Saving and loading both take an order number along with the SerializationInfo that
        ''' IDrawList passes around.
        ''' </summary>
        Sub SaveToStream(ByVal vInfo As SerializationInfo, ByVal vOrderNr As Integer)

        ''' <summary>
        ''' Move has a relative overload that takes deltas and an absolute overload that takes a new
        ''' location.
        ''' </summary>
        Sub Move(ByVal vDeltaX As Integer, ByVal vDeltaY As Integer)

        Sub Move(ByVal newLocation As Point)

        Sub MoveHandleTo(ByVal vPoint As Point, ByVal vHandleNr As Integer)

        Sub LoadFromStream(ByVal vInfo As SerializationInfo, ByVal vOrderNr As Integer)

        Sub Draw(ByVal g As Graphics)

        Sub DrawHandles(ByVal g As Graphics)

#Region "Debug"

        Sub Dump()

#End Region

#End Region

#Region "Interne Eigenschaften"

        Property PixelIndArray() As Integer()

        Property PixelPntArray() As Point()

#End Region

#Region "Serialisierung"

        ReadOnly Property BitmapRect() As Rectangle

        ReadOnly Property BitmapSize() As Size

        ReadOnly Property BottomTop() As Boolean

        ReadOnly Property Location() As Point

#End Region

#Region "Modifizierende Eigenschaften"

        Property Selected() As Boolean

        Property Text() As String

        Property TextBounds() As Rectangle

        Property Width() As Integer

        Property Font() As System.Drawing.Font

#End Region

#Region "Aktualisierung durch Modifizierende Eigenschaften"

        ''' <summary>
        ''' Bounds, Color, DashColor, DeInterlace and Number are settable, whereas Location,
        ''' BitmapRect, BitmapSize and BottomTop above are read-only.
        ''' </summary>
        Property Bounds() As Rectangle

        Property Color() As Color

        Property DashColor() As System.Drawing.Color

        Property DeInterlace() As Enums.DeInterlace

        Property Number() As Integer

#End Region

#Region "Nicht modifizierende Eigenschaften"

        ReadOnly Property HandleCount() As Integer

        ReadOnly Property DrawType() As Enums.DrawToolType

#End Region

#Region "Abgeleitete Eigenschaften"

        ReadOnly Property IsDisposed() As Boolean

        ReadOnly Property SupportedProperties() As Integer

#End Region

#Region "Senden / Empfangen von Daten"

        ReadOnly Property gSmoothingMode() As SmoothingMode

#End Region

#Region "DrawAreaBounds"

        Property DrawAreaBounds() As Rectangle

#End Region

#Region "Event"

        ''' <summary>
        ''' _EDisposed uses the standard System.EventHandler signature, unlike the custom argument
        ''' types used elsewhere.
        ''' </summary>
        Event _EDisposed As System.EventHandler

#End Region

#Region "IDisposableEx"

        Sub Dispose()

#End Region

#Region "Initialisierung"

        Sub SetDefaultText()

#End Region

    End Interface

End Namespace
