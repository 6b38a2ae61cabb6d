' Declares spot analysis on a frame buffer. CalSpotBrightness takes a buffer, a figure and a
' percent and returns IFrameSpotProperty, which exposes spot, sorted, edge and hot pixel arrays
' along with brightness, diameter, location and elapsed time. IFrameSpotControl adds a switch for
' enabling its events.
Option Explicit On
Option Infer On

Imports DALDATOR.Framework.Core.Enums
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.EventArgs
Namespace INTERFACEs

Public Interface IFrameSpotProperty
    ' spot
    ReadOnly Property CalSpotPixels As PixelEx()
    ReadOnly Property CalSpotPixelsSorted As PixelEx()
    ReadOnly Property CalEdgePixels As PixelEx()
    ReadOnly Property CalHotPixels As PixelEx()
    ReadOnly Property ElapsedMilliseconds As Long
    ReadOnly Property SpotBrightness As Byte
    ReadOnly Property SpotDiameter As Int32
    ReadOnly Property SpotLocation As Point
    ReadOnly Property FrameSpotImpl As IFrameSpot

    ReadOnly Property IsDisposed As Boolean

End Interface


Public Interface IFrameSpot
    Inherits IBaseClassEx, IFrameSpotProperty, IFrameSpotEvents

    Sub SetFrameSpotImpl(ByVal vFrameSpotImpl As IFrameSpot)

    ''' <summary>
    ''' Returns IFrameSpotProperty, which IFrameSpot itself inherits, so the returned object may be
    ''' of either type.
    ''' </summary>
    Function CalSpotBrightness(ByVal vFrameBufferImpl As IFrameBuffer,
                               ByVal vFigureImpl As ISpotFigure,
                               ByVal vPercent As Int32) As IFrameSpotProperty

    ''' <summary>
    ''' Draws the given SpotPixels into a frame buffer in a single color.
    ''' </summary>
    Sub DrawOnBuffer(ByVal vSpotPixels As SpotPixels,
                     ByVal vFrameBufferImpl As IFrameBuffer,
                     ByVal vColor As Color)

    ReadOnly Property IsDisposed As Boolean

End Interface

Public Interface IFrameSpotControl
    Inherits IFrameSpot

    Sub SetEventsEnabled(ByVal vEventsEnabled As Boolean)

    ReadOnly Property EventsEnabled As Boolean



End Interface

End Namespace
