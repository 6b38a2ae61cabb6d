' Declares a frame display built on bitmap and bitmap-updater interfaces. Setter and property
' pairs link a PictureBox, a zoom control and a BitmapExUpdater implementation. It exposes a pixel
' position as X, Y, Point and index, with a brightness, controls zoom visibility and display
' focus, and draws text, ellipses and hot pixels onto the current frame.
Option Explicit On
Option Infer On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs
Public Interface IFrameDisplay
    Inherits IBaseClassEx, IBitmapEx
    Inherits IBitmapExUpdaterFunction, IBitmapExUpdaterProperty

    Sub SetFrameDisplay(value As IFrameDisplay)
    ReadOnly Property FrameDisplay As IFrameDisplay

    Sub SetBitmapExUpdaterImpl(value As IBitmapExUpdater)
    ReadOnly Property BitmapExUpdaterImpl As IBitmapExUpdater

    Sub SetFrameZoomControl(ByVal vFrameZoomControl As IFrameZoomControl)
    ReadOnly Property FrameZoomControl As IFrameZoomControl

    ''' <summary>
    ''' The setter takes a plain PictureBox, but the property is typed PictureBoxEx.
    ''' </summary>
    Sub SetPictureBox(vPictureBox As PictureBox)
    ReadOnly Property PictureBox As PictureBoxEx


    ReadOnly Property PixelPositionX As Int32
    ReadOnly Property PixelPositionY As Int32
    ReadOnly Property PixelPosition As Point
    ReadOnly Property PixelIndex As Int32
    ''' <summary>
    ''' A single Byte, so the brightness ranges from 0 to 255.
    ''' </summary>
    ReadOnly Property PixelBrightness As Byte

    Sub HideZoom()
    Sub ShowZoom()
    ReadOnly Property ZoomVisible As Boolean
    Sub SetDisplayFocused(ByVal value As Boolean)
    ReadOnly Property DisplayFocused As Boolean


    Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vLocation As Point, ByVal vTextAlign As ContentAlignment)
    Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vLocation As Point, ByVal vTextAlign As ContentAlignment, vForeColor As Brush)
    ''' <summary>
    ''' The full overload adds a Font, an offset point and a background brush. The shorter overloads
    ''' use a ContentAlignment instead.
    ''' </summary>
    Sub DrawTextOnCurFrame(ByVal vText As String, ByVal vFont As Font, ByVal vLocation As Point, ByVal vOffset As Point, ByVal vForeColor As Brush, ByVal vBackColor As Brush)

    Sub DrawEllipseOnCurFrame(ByVal vSpotLocation As Point, ByVal vSpotDiameter As Int32, ByVal vForeColor As Brush, ByVal vBackColor As Brush)
    ''' <summary>
    ''' The shorter overload leaves out both brushes.
    ''' </summary>
    Sub DrawEllipseOnCurFrame(ByVal vSpotLocation As Point, ByVal vSpotDiameter As Int32)
    Sub DrawHotPixelsOnCurFrame(ByVal vHotPixels As PixelEx(), vSpotLocation As Point)
End Interface
End Namespace
