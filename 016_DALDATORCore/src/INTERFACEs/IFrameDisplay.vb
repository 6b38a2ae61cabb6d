Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports DALDATOR.Core.Structures

Namespace INTERFACEs

    ''' <summary>
    ''' Shows frames and links to a zoom control, a PictureBox and another IFrameDisplay.
    ''' SetPictureBox takes any PictureBox, but the PictureBox property is typed PictureBoxEx. Pixel
    ''' position, index and brightness refer to the pixel under the cursor, and brightness is one
    ''' Byte from 0 to 255.
    ''' </summary>
    Public Interface IFrameDisplay
        Inherits IBitmapExUpdaterFunction, IBitmapExUpdaterProperty, IBitmapEx, IBaseClassEx

#Region "Frimedisplay"
        ' Setzt das Frimedisplay
        Sub SetFrameDisplay(ByVal value As IFrameDisplay)

        ' Frimedisplay-Instanz
        ReadOnly Property FrameDisplay() As IFrameDisplay
#End Region

#Region "BitmapExUpdater"

        ' Setzt die BitmapExUpdater-Instanz
        Sub SetBitmapExUpdaterImpl(ByVal value As IBitmapExUpdater)

        ' BitmapExUpdater-Instanz
        ReadOnly Property BitmapExUpdaterImpl() As IBitmapExUpdater

#End Region

#Region "Framezoom"

        ' Setzt das Framezoomcontrol
        Sub SetFrameZoomControl(ByVal vFrameZoomControl As IFrameZoomControl)

        ' Instanz des Framezoomcontrol
        ReadOnly Property FrameZoomControl() As IFrameZoomControl

#End Region

#Region "PictureBox"
        ' Setzt die PictureBox
        Sub SetPictureBox(ByVal vPictureBox As PictureBox)

        ' Instanz der eigenen PictureBox
        ReadOnly Property PictureBox() As Classes.PictureBoxEx
#End Region

#Region "X Pixelposition"
        ' Gibt die X Position des Pixels relativ zum Bild aus, auf den sich der Cursor befindet
        ReadOnly Property PixelPositionX() As Integer
#End Region

#Region "Y Pixelposition"
        ' Gibt die Y Position des Pixels relativ zum Bild aus, auf den sich der Cursor befindet
        ReadOnly Property PixelPositionY() As Integer
#End Region

#Region "Pixelposition (Punkt)"
        ' Gibt die Position des Pixels relativ zum Bild aus, auf den sich der Cursor befindet
        ReadOnly Property PixelPosition() As Point
#End Region

#Region "Bildpunktzähler"
        ' Gibt den Bildpunktzähler zurück
        ReadOnly Property PixelIndex() As Integer
#End Region

#Region "Pixelhelligkeit"
        ' Gibt die Helligkeit des Pixels zurück
        ReadOnly Property PixelBrightness() As Byte
#End Region

#Region "FrameDisplay, Zoomcontrol, Zoomform ausblenden"

        ''' <summary>
        ''' HideZoom, ShowZoom and ZoomVisible are also declared on IFrameZoomControl and
        ''' IGrabberControl.
        ''' </summary>
        Sub HideZoom()

#End Region

#Region "FrameDisplay, Zoomcontrol, Zoomform einblenden"

        Sub ShowZoom()

        ' Gibt an, ob das FrameZoom aktuell angezeigt wird oder nicht
        ReadOnly Property ZoomVisible() As Boolean

#End Region

#Region "Display - Focused"

        ' Instanz DisplayFocused
        Sub SetDisplayFocused(ByVal value As Boolean)

        ''' <summary>
        ''' Read-only. It changes through SetDisplayFocused.
        ''' </summary>
        ReadOnly Property DisplayFocused() As Boolean

#End Region

#Region "darstellen von Text"

        ' Stellt einen Text auf die BitmapBuffer der Display-Control dar
        Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vLocation As Point, ByVal vTextAlign As ContentAlignment)

        ' Stellt einen Text auf die BitmapBuffer der Display-Control dar
        Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vLocation As Point, ByVal vTextAlign As ContentAlignment, ByVal vForeColor As Brush)

        ''' <summary>
        ''' The fullest overload, adding a font, an offset and a background brush. Colors are passed
        ''' as Brush objects, not Color values.
        ''' </summary>
        Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vFont As System.Drawing.Font, ByVal vLocation As Point, ByVal vOffset As Point, ByVal vForeColor As Brush, ByVal vBackColor As Brush)

#End Region

#Region "darstellen der Spotposition"

        ' Zeichnet den Spot auf den aktuell angezeigten Frame
        Sub DrawEllipseOnCurFrame(ByVal vSpotLocation As Point, ByVal vSpotDiameter As Integer, ByVal vForeColor As Brush, ByVal vBackColor As Brush)

        ' Zeichnet den Spot auf den aktuell angezeigten Frame
        Sub DrawEllipseOnCurFrame(ByVal vSpotLocation As Point, ByVal vSpotDiameter As Integer)

        ' Zeichnen der HotPixels im Display
        Sub DrawHotPixelsOnCurFrame(ByVal vHotPixels As PixelEx(), ByVal vSpotLocation As Point)

#End Region

    End Interface

End Namespace
