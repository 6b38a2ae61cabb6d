Namespace INTERFACEs

    ''' <summary>
    ''' A frame with byte and pixel access, an order number (Index) and frame events.
    ''' </summary>
    Public Interface IFrameBuffer
        Inherits IFrame, IFrameBufferEvents

#Region "Locken / Entlocken"

        ''' <summary>
        ''' Locked reports the state set by Lock and UnLock. Calling UnLock in a Finally block keeps
        ''' an exception from leaving the buffer locked.
        ''' </summary>
        Sub Lock()

        Sub UnLock()

#End Region

#Region "Bytes manipulieren"

        ' Setzt einen Byte an Position index
        Sub SetByte(ByVal Index As Integer, ByVal Value As Byte)

        ' Liest den Byte an Position index aus
        Function GetByte(ByVal Index As Integer) As Byte

#End Region

#Region "Pixel manipulieren"

        ' Setzt einen Pixel an die Position (X, Y)
        Sub SetPixel(ByVal X As Integer, ByVal Y As Integer, ByVal value As DALDATOR.Core.Structures.PixelEx)

        ' Liest einen Pixel von der Position (X, Y) aus
        Function GetPixel(ByVal X As Integer, ByVal Y As Integer) As DALDATOR.Core.Structures.PixelEx

#End Region

#Region "Akualisierung"
        ReadOnly Property Locked() As Boolean

#End Region

#Region "Framezähler zurückgeben"

        ' Ordnungsnummer des Framebuffers
        ReadOnly Property Index() As Integer

#End Region

    End Interface

End Namespace
