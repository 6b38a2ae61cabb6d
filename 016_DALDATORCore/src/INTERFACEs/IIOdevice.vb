' Describes one disposable IO device. It is opened, queried for identity and channel counts, read
' and written per channel, then closed.
Namespace INTERFACEs
Public Interface IIOdevice
    Inherits IDisposableEx

#Region "Declarations"
    ''' <summary>
    ''' Exposes the underlying device as an untyped object.
    ''' </summary>
    ReadOnly Property DeviceObject() As Object
#End Region

#Region "Methods"
    Sub Open()
    ReadOnly Property IsOpen() As Boolean

    Function ReadDescription() As String
    Function ReadArticlenumber() As String
    Function ReadSerialnumber() As String

    ''' <summary>
    ''' The four counts report how many digital and analog inputs and outputs exist. The per-channel
    ''' methods below take an index for each of these channel kinds.
    ''' </summary>
    Function ReadDiCount() As UInt16
    Function ReadDoCount() As UInt16
    Function ReadAiCount() As UInt16
    Function ReadAoCount() As UInt16

    ''' <summary>
    ''' Whole-state read and write sit next to per-channel access. Digital channels use Boolean
    ''' values and analog channels use Double.
    ''' </summary>
    Sub ReadState()
    Function ReadDiState(vChannelIndex As Integer) As Boolean
    Function ReadDoState(vChannelIndex As Integer) As Boolean
    Function ReadAiState(vChannelIndex As Integer) As Double
    Function ReadAoState(vChannelIndex As Integer) As Double

    Sub WriteState()
    Sub WriteDoState(vChannelIndex As Integer, value As Boolean)
    Sub WriteDiState(vChannelIndex As Integer, value As Boolean)
    Sub WriteAoState(vChannelIndex As Integer, value As Double)
    Sub Close()
#End Region

End Interface
End Namespace
