Namespace INTERFACEs
''' <summary>
''' Digital channel states are Boolean and analog states Double. Channel counts are UShort, so each
''' kind has at most 65535 channels.
''' </summary>
Public Interface IIOdevice
    Inherits IDisposableEx

#Region "Methods"
    ReadOnly Property DeviceObject As Object

    ''' <summary>
    ''' The implementing Control prepare the required 
    ''' settings and Event-handler
    ''' </summary>
    Sub Open()

    ReadOnly Property IsOpen As Boolean

    Function ReadDescription() As String
    Function ReadArticlenumber() As String
    Function ReadSerialnumber() As String
    Function ReadDiCount() As UShort
    Function ReadDoCount() As UShort
    Function ReadAiCount() As UShort
    Function ReadAoCount() As UShort

    ''' <summary>
    ''' ReadState and WriteState take no channel, while the per-channel methods take an Integer
    ''' index.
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

    ''' <summary>
    ''' The implementing Control closes all
    ''' Event-handler and cleans up the Settings
    ''' </summary>
    Sub Close()

#End Region

End Interface
End Namespace
