' Reports a brightness spot computed on one frame buffer. It pairs the IFrameBuffer with the
' IFrameSpot result and forwards the spot's pixel arrays, brightness, diameter, location and
' timing. Neither object is copied, and each property reads the wrapped object when accessed. Both
' references must be non-Nothing for the properties that use them.
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.INTERFACEs
Namespace EventArgs
    Public Class SpotBrightnessCalculatedEventArgs
        Inherits System.EventArgs
        Implements IFrameSpotProperty

        Private _vFrameBuffer As IFrameBuffer
        Private _vFrameSpotImpl As IFrameSpot

        Public Sub New(ByVal vFrameBufferImpl As IFrameBuffer, ByVal vDALDATORFrameSpotClass As IFrameSpot)
            _vFrameBuffer = vFrameBufferImpl
            _vFrameSpotImpl = vDALDATORFrameSpotClass
        End Sub

        Public ReadOnly Property FrameBuffer As IFrameBuffer
            Get
                Return _vFrameBuffer
            End Get
        End Property

        ''' <summary>
        ''' Read from the buffer on each access rather than stored, so it follows the buffer's Index
        ''' if that changes.
        ''' </summary>
        Public ReadOnly Property FrameBufferIndex() As Integer
            Get
                Return _vFrameBuffer.Index
            End Get
        End Property


        ''' <summary>
        ''' Both the sorted and unsorted spot pixels come from the spot object; no sorting is done
        ''' here.
        ''' </summary>
        Public ReadOnly Property CalSpotPixelsSorted() As PixelEx() Implements IFrameSpotProperty.CalSpotPixelsSorted
            Get
                Return _vFrameSpotImpl.CalSpotPixelsSorted
            End Get
        End Property

        Public ReadOnly Property CalSpotPixels() As PixelEx() Implements IFrameSpotProperty.CalSpotPixels
            Get
                Return _vFrameSpotImpl.CalSpotPixels
            End Get
        End Property
        Public ReadOnly Property ElapsedMilliseconds As Long Implements IFrameSpotProperty.ElapsedMilliseconds
            Get
                Return _vFrameSpotImpl.ElapsedMilliseconds
            End Get
        End Property
        ''' <summary>
        ''' The edge and hot pixel sets are likewise forwarded unchanged from the spot object.
        ''' </summary>
        Public ReadOnly Property CalEdgePixels() As PixelEx() Implements IFrameSpotProperty.CalEdgePixels
            Get
                Return _vFrameSpotImpl.CalEdgePixels
            End Get
        End Property
        Public ReadOnly Property CalHotPixels() As PixelEx() Implements IFrameSpotProperty.CalHotPixels
            Get
                Return _vFrameSpotImpl.CalHotPixels
            End Get
        End Property
        ''' <summary>
        ''' A Byte, so the brightness is confined to 0 through 255.
        ''' </summary>
        Public ReadOnly Property SpotBrightness() As Byte Implements IFrameSpotProperty.SpotBrightness
            Get
                Return _vFrameSpotImpl.SpotBrightness
            End Get
        End Property

        Public ReadOnly Property FrameSpotImpl As IFrameSpot Implements IFrameSpotProperty.FrameSpotImpl
            Get
                Return _vFrameSpotImpl
            End Get
        End Property
        Public ReadOnly Property SpotDiameter As Integer Implements IFrameSpotProperty.SpotDiameter
            Get
                Return _vFrameSpotImpl.SpotDiameter
            End Get
        End Property
        ''' <summary>
        ''' Point is a structure, so the caller gets a copy of the location.
        ''' </summary>
        Public ReadOnly Property SpotLocation As System.Drawing.Point Implements IFrameSpotProperty.SpotLocation
            Get
                Return _vFrameSpotImpl.SpotLocation
            End Get
        End Property
        ''' <summary>
        ''' Private but implementing the interface, so only an IFrameSpotProperty reference can read
        ''' it.
        ''' </summary>
        Private ReadOnly Property IsDisposed As Boolean Implements IFrameSpotProperty.IsDisposed
            Get
                Return _vFrameSpotImpl.IsDisposed
            End Get
        End Property
    End Class
End Namespace
