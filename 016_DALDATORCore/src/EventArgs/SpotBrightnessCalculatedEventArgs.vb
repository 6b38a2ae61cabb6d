' Event data that pairs a frame buffer with a frame spot and hands a handler the spot's calculated
' results. Each IFrameSpotProperty member forwards one to one to the held IFrameSpot, and
' FrameBuffer and FrameBufferIndex read from the held buffer. Only the two references are stored,
' so what a handler reads depends on when it reads, not on when the event was raised.
#Region " Imports "

Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures

#End Region

Namespace EventArgs 

    ''' <summary>
    ''' Spot values are read from the IFrameSpot at access time, not captured at construction.
    ''' </summary>
    Public Class SpotBrightnessCalculatedEventArgs
        Inherits System.EventArgs
        Implements IFrameSpotProperty


#Region " Construction and Destruction "

        ''' <summary>
        ''' Neither argument is checked. A Nothing buffer makes FrameBuffer members throw, and a
        ''' Nothing spot makes every spot property throw.
        ''' </summary>
        Public Sub New(ByVal vFrameBufferImpl As IFrameBuffer, ByVal vDALDATORFrameSpotClass As INTERFACEs.IFrameSpot)
            _vFrameBuffer = vFrameBufferImpl
            _vFrameSpotImpl = vDALDATORFrameSpotClass
        End Sub

#End Region

#Region " Variables "

        ''' <summary>
        ''' Assigned only in the constructor, so an instance always refers to the same buffer and
        ''' spot objects, though what those objects report can change between reads.
        ''' </summary>
        Private ReadOnly _vFrameBuffer As IFrameBuffer
        Private ReadOnly _vFrameSpotImpl As IFrameSpot

#End Region

#Region " Properties "
#Region " IThermalImageBufferProperty "

        ''' <summary>
        ''' Carries no Implements clause, so unlike the spot members it is reachable only through
        ''' this class type.
        ''' </summary>
        Public ReadOnly Property FrameBuffer() As IFrameBuffer
            Get
                Return _vFrameBuffer
            End Get
        End Property

        ''' <summary>
        ''' Read through the buffer on each access, so it follows the buffer's current index.
        ''' </summary>
        Public ReadOnly Property FrameBufferIndex() As Integer 
            Get
                Return _vFrameBuffer.Index
            End Get
        End Property

#End Region


#Region " IFrameSpotProperty "

        ''' <summary>
        ''' The array-valued members pass on whatever the spot returns, with no copying at this
        ''' level.
        ''' </summary>
        Public ReadOnly Property CalSpotPixelsSorted() As PixelEx() Implements IFrameSpotProperty.CalSpotPixelsSorted
            Get
                Return _vFrameSpotImpl.CalSpotPixelsSorted
            End Get
        End Property

        Public ReadOnly Property CalSpotPixels As PixelEx() Implements IFrameSpotProperty.CalSpotPixels
            Get
                Return _vFrameSpotImpl.CalSpotPixels
            End Get
        End Property

        Public ReadOnly Property ElapsedMilliseconds As Long Implements IFrameSpotProperty.ElapsedMilliseconds
            Get
                Return _vFrameSpotImpl.ElapsedMilliseconds
            End Get
        End Property

        Public ReadOnly Property CalEdgePixels As PixelEx() Implements IFrameSpotProperty.CalEdgePixels
            Get
                Return _vFrameSpotImpl.CalEdgePixels
            End Get
        End Property

        Public ReadOnly Property CalHotPixels As PixelEx() Implements IFrameSpotProperty.CalHotPixels
            Get
                Return _vFrameSpotImpl.CalHotPixels
            End Get
        End Property

        ''' <summary>
        ''' Being a Byte, the brightness is always within 0 to 255.
        ''' </summary>
        Public ReadOnly Property SpotBrightness() As Byte Implements IFrameSpotProperty.SpotBrightness
            Get
                Return _vFrameSpotImpl.SpotBrightness
            End Get
        End Property

        ''' <summary>
        ''' Exposes the spot object itself, so a handler can reach members of IFrameSpot beyond the
        ''' read-only values forwarded here.
        ''' </summary>
        Public ReadOnly Property FrameSpotImpl() As IFrameSpot Implements IFrameSpotProperty.FrameSpotImpl
            Get
                Return _vFrameSpotImpl
            End Get
        End Property

        Public ReadOnly Property SpotDiameter() As Integer Implements IFrameSpotProperty.SpotDiameter
            Get
                Return _vFrameSpotImpl.SpotDiameter
            End Get
        End Property

        Public ReadOnly Property SpotLocation() As Point Implements IFrameSpotProperty.SpotLocation
            Get
                Return _vFrameSpotImpl.SpotLocation
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Private, so it is reachable only through IFrameSpotProperty.
        ''' </summary>
        Private ReadOnly Property IsDisposed As Boolean Implements IFrameSpotProperty.IsDisposed
            Get
                ' Lets code holding the interface check whether the spot behind these values has
                ' been disposed before reading the other members.
                Return _vFrameSpotImpl.IsDisposed
            End Get
        End Property
#End Region

    End Class 
End Namespace 
