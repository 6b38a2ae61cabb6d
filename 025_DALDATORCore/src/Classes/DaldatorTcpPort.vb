Namespace Classes
''' <summary>
''' TCP port of a DaldatorDevice: a network adapter or a 140 series device. Discovery asks "$BR"
''' to tell them apart; the adapter's own parameters sit on its ParamDevice.
''' </summary>
Public Class DaldatorTcpPort
    Inherits TcpPort

    Public Sub New()
        MyBase.New()
        init()
    End Sub

    Public Sub New(ByVal ip As String, ByVal portnumber As Integer)
        MyBase.New(ip, portnumber)
        init()
    End Sub

    Private Sub init()
        TreeNodeTemplate = New DaldatorDiscoverTreeNode
        ParamDevice = New DaldatorTcpPortParamDevice(Me)
    End Sub

    ''' <summary>"$BR" answered "no": the device itself speaks TCP.</summary>
    Public Property Is140SeriesDevice As Boolean
    ''' <summary>"$BR" answered a number: a serial adapter with its own baud rate.</summary>
    Public Property IsCLAdapter As Boolean

    Public ReadOnly Property BaudrateSupported As Boolean
        Get
            Return IsCLAdapter
        End Get
    End Property

    Public ReadOnly Property DataportSupported As Boolean
        Get
            Return IsCLAdapter
        End Get
    End Property

End Class

''' <summary>
''' The network adapter seen as a device: its "$" parameters (stream mode, sample time, data
''' port) are sent without a device address.
''' </summary>
Public Class DaldatorTcpPortParamDevice
    Inherits DaldatorDevice

    Public Param_StreamMode As DaldatorParam_TcpPort_IF_StreamMode
    Public Param_SampleTime As DaldatorParam_TcpPort_TI_SampleTime
    Public Param_DataPort As DaldatorParam_TcpPort_DP_Dataport

    Public Sub New(ByVal port As DaldatorTcpPort)
        MyBase.New()
        Me.PORT = port
        Me.DeviceAddress = ""
        ' The parameter panel reads the firmware version of every device it shows; an adapter has
        ' no device ID, so the version is the fixed "none" answer and needs no request.
        DeviceFirmwareVersion = New DaldatorParam_DeviceFirmwareVersion(Me)
        Param_StreamMode = New DaldatorParam_TcpPort_IF_StreamMode(Me)
        Param_SampleTime = New DaldatorParam_TcpPort_TI_SampleTime(Me)
        Param_DataPort = New DaldatorParam_TcpPort_DP_Dataport(Me)
        ParamList.Add(Param_StreamMode)
        ParamList.Add(Param_SampleTime)
        ParamList.Add(Param_DataPort)
    End Sub

End Class
End Namespace
