' Describes one pixel by its position, its index and its colour, plus a single brightness byte
' used for sorting and threshold tests. The constructors differ in how brightness is set: none,
' given directly as a grey value, or averaged from red, green and blue. SetBrightness can later
' replace that byte without touching the colours. CompareTo orders pixels by brightness and also
' sets a shared flag in Helper.Constants, so sorting has a side effect outside the structure.
#Region " Imports "

Imports System.Drawing
Imports DALDATOR.Core.INTERFACEs

#End Region

Namespace Structures 

    <DebuggerDisplay("B={Brightness}")>
    Public Structure PixelEx
        Implements IPixelEx

        Private _vBrightnessByte As Byte
        ''' <summary>
        ''' Used only by the RGB constructor to average the channels, and not read anywhere else.
        ''' </summary>
        Private _vBrightnessInt As Int32
        Private _vIndex As Integer
        Private _vX As Integer
        Private _vY As Integer

        Private _vR As Integer
        Private _vG As Integer
        Private _vB As Integer

        ''' <summary>
        ''' Brightness and all colour channels stay 0 with this constructor.
        ''' </summary>
        Public Sub New(ByVal vX As Integer, ByVal vY As Integer, ByVal vIndex As Integer)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
        End Sub

        ''' <summary>
        ''' The same byte is used for brightness and for all three channels, so the pixel is grey.
        ''' </summary>
        Public Sub New(ByVal vX As Integer, ByVal vY As Integer, ByVal vIndex As Integer, ByVal vBrightness As Byte)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
            _vBrightnessByte = vBrightness
            _vR = _vBrightnessByte
            _vG = _vBrightnessByte
            _vB = _vBrightnessByte
        End Sub

        ''' <summary>
        ''' The channels are summed as Int32 to avoid Byte overflow, then divided by 3 and rounded
        ''' by CInt. Example: 10, 20 and 31 give 61 / 3 = 20.33, so brightness is 20. For 255, 255
        ''' and 254 the result is 764 / 3 = 254.67, which rounds to 255.
        ''' </summary>
        Public Sub New(ByVal vX As Integer, ByVal vY As Integer, ByVal vIndex As Integer, ByVal vR As Byte, ByVal vG As Byte, ByVal vB As Byte)
            _vIndex = vIndex
            _vX = vX
            _vY = vY
            _vBrightnessInt += vR
            _vBrightnessInt += vG
            _vBrightnessInt += vB
            _vBrightnessInt = CInt(_vBrightnessInt / 3)
            _vBrightnessByte = CByte(_vBrightnessInt)
            _vR = vR
            _vG = vG
            _vB = vB
        End Sub

        ''' <summary>
        ''' Changes only the brightness byte; R, G and B keep their earlier values.
        ''' </summary>
        Public Sub SetBrightness(ByVal value As Byte) Implements IPixelEx.SetBrightness
            _vBrightnessByte = value
        End Sub

        ''' <summary>
        ''' Returns a negative, zero or positive result from comparing brightness bytes. Whenever
        ''' this pixel is brighter, it sets the shared SpotBrightnessSortable flag to True; nothing
        ''' here sets it back to False.
        ''' </summary>
        Public Function CompareTo(ByVal vPixelEx As PixelEx) As Integer Implements IComparable(Of PixelEx).CompareTo
            Dim vNr As Integer = 0
            vNr = _vBrightnessByte.CompareTo(vPixelEx.Brightness)
            If vNr > 0 Then
                Helper.Constants.SpotBrightnessSortable = True
            End If
            Return vNr
        End Function

        ''' <summary>
        ''' Compares the brightness byte with a fractional threshold. Example: brightness 128 is
        ''' greater than 127.5 but not greater than 128.0.
        ''' </summary>
        Public Shared Operator >(ByVal vPixelEx As PixelEx, ByVal vThreshold As Single) As Boolean
            Return vPixelEx.Brightness > vThreshold
        End Operator

        Public Shared Operator <(ByVal vPixelEx As PixelEx, ByVal vThreshold As Single) As Boolean
            Return vPixelEx.Brightness < vThreshold
        End Operator

        Public ReadOnly Property Brightness As Byte Implements IPixelEx.Brightness
            Get
                Return _vBrightnessByte
            End Get
        End Property

        Public ReadOnly Property Index As Integer Implements IPixelEx.Index
            Get
                Return _vIndex
            End Get
        End Property

        Public ReadOnly Property X As Integer Implements IPixelEx.X
            Get
                Return _vX
            End Get
        End Property

        Public ReadOnly Property Y As Integer Implements IPixelEx.Y
            Get
                Return _vY
            End Get
        End Property

        Public ReadOnly Property R As Byte Implements IPixelEx.R
            Get
                Return CByte(_vR)
            End Get
        End Property

        Public ReadOnly Property G As Byte Implements IPixelEx.G
            Get
                Return CByte(_vG)
            End Get
        End Property

        Public ReadOnly Property B As Byte Implements IPixelEx.B
            Get
                Return CByte(_vB)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose

        End Sub

    End Structure 
End Namespace 
