Imports System
Imports System.Drawing
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums

Namespace INTERFACEs

    ''' <summary>
    ''' Results of a spot calculation: spot, sorted spot, edge and hot pixels as PixelEx arrays. It
    ''' also holds mean brightness inside the spot as a Byte from 0 to 255, the diameter, the
    ''' location and the run time in milliseconds as a Long.
    ''' </summary>
    Public Interface IFrameSpotProperty

#Region "SpotPixels"
        ' Liefert die Spotposition als Array von Pixeln zurück
        ReadOnly Property CalSpotPixels() As PixelEx()
        ' Zusätzliches Sortieren der Spotpixel
        ReadOnly Property CalSpotPixelsSorted() As PixelEx()
#End Region

#Region "EdgePixels"
        ' Liefert die Kantenpixel zurück
        ReadOnly Property CalEdgePixels() As PixelEx()
#End Region

#Region "Kalkulierte HotPixels"
        ' Liefert die Spotposition als Array von Pixeln zurück
        ReadOnly Property CalHotPixels() As PixelEx()
#End Region

#Region "verstrichene Zeit in Millisekunden"
        ' Gibt die verstrichene Zeit in Millisekunden an 
        ReadOnly Property ElapsedMilliseconds() As Long
#End Region

#Region "Spothelligkeit"

        ' Gibt die mittlere Helligkeit binnen der Spotflaeche an 
        ReadOnly Property SpotBrightness() As Byte

#End Region

#Region "Spotdurchmesser"
        ' Gibt den Durchmesser des Spots an 
        ReadOnly Property SpotDiameter() As Integer
#End Region

#Region "Spotposition"
        ' Gibt die Spotposition an 
        ReadOnly Property SpotLocation() As Point
#End Region

#Region "FrameSpotImpl"
        ' Gibt die instanzierte SpotImpl zurück
        ReadOnly Property FrameSpotImpl() As IFrameSpot
#End Region

#Region "disposed"
        ' Gibt an, ob die Instanz verworfen wurde 
        ReadOnly Property IsDisposed() As Boolean
#End Region

    End Interface

End Namespace
