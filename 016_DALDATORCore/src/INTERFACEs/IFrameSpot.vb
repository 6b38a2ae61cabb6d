Imports System
Imports System.Drawing
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    ''' <summary>
    ''' Detects a bright spot on a frame buffer. CalSpotBrightness returns its results as
    ''' IFrameSpotProperty, and any calculation still running is cancelled and restarted.
    ''' </summary>
    Public Interface IFrameSpot
        Inherits IFrameSpotProperty, IFrameSpotEvents, IBaseClassEx

#Region "Spotimpl"
        Sub SetFrameSpotImpl(ByVal vFrameSpotImpl As IFrameSpot)
#End Region

#Region "kalkuliert die Spotposition"
        ' Kalkuliert die Spotposition und gibt diese über die instanzierten Properties
        ' zurück. Ein laufendes Verfahren wird automatisch abgebrochen und neu gestartet.
        Function CalSpotBrightness(ByVal vFrameBufferImpl As IFrameBuffer, ByVal vFigureImpl As ISpotFigure, ByVal vPercent As Integer) As IFrameSpotProperty
#End Region

#Region "zeichnen"

        ' Zeichnet das Spot in den Vordergrunddisplaybuffer auf den
        ' Framebuffer
        Sub DrawOnBuffer(ByVal vSpotPixels As SpotPixels, ByVal vFrameBufferImpl As IFrameBuffer, ByVal vColor As Color)
#End Region

        ''' <summary>
        ''' Redeclares IFrameSpotProperty.IsDisposed and hides it. An implementing class must cover
        ''' both.
        ''' </summary>
        ReadOnly Property IsDisposed() As Boolean

    End Interface

End Namespace
