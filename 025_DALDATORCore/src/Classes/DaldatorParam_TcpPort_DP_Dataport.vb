' Provides the editable TCP port number of a network adapter, read and written with the $DP
' command through DPDataEt. Its text-box mask is enabled only while the adapter's stream mode
' parameter reads 0. The mask state is re-requested each time that stream mode parameter is
' uploaded. A successful upload also updates the port object's Portnumber and asks the user to
' restart the adapter.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms
Imports System.IO.Ports
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Classes
Namespace Classes

    ''' <summary>
    ''' Data port parameter of the network adapter. It is supported only on a TCP_DALDATOR port that
    ''' reports DataportSupported.
    ''' </summary>
    Public Class DaldatorParam_TcpPort_DP_Dataport : Inherits DaldatorParam__commonUpLoad
        Public Sub New(device As DaldatorDevice)
            MyBase.New(device, New DPDataEt)
            Me.ParamText = "Data port"
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

#Region "Device param upload change collection"
        Protected Overrides Sub OnDeviceParamUploaded(sender As Object, e As EventArgs.ParamLoadEventArgs)
            MyBase.OnDeviceParamUploaded(sender, e)
            ' ParamMaskEnabled depends on the stream mode parameter. Without this re-request, the
            ' mask would keep the enabled state computed before the mode changed.
            If e.Param Is Me.DaldatorDevice_Tcp.Param_StreamMode Then
                RaisMaskSetSateRequired()
            End If
        End Sub
#End Region


        Protected Overrides Function doLoadParam(e As ParamLoadData) As PortResponse
            Return doLoadParam(e, False)
        End Function
        Public Overrides Function doUploadParam(e As ParamUploadData) As PortResponse
            Dim resp As PortResponse = MyBase.doUploadParam(e)
            If resp.Result = PortRequestResult.SUCCESS Then
                ' Runs only after a successful upload, so on failure the port keeps its old
                ' number. The message box blocks the calling thread until it is dismissed.
                Me.Device.PORT.ToTCP_DALDATOR.Portnumber = e.Value
                MsgBox("Restart please the adapter.", MsgBoxStyle.Information)
            End If
            Return resp
        End Function

        Protected Overrides Function GetValueMaskObject(value As Object) As Object
            ' Returns 0 before the UPP data exists. Otherwise the value goes through Val and CInt,
            ' so "8080" and "8080x" both give 8080. DPDataEt.doParse then stores it as Dataport
            ' and returns it.
            If Me.UppData Is Nothing Then Return 0
            Return CType(UppData, DALDATOR.Core.UPP.DPDataEt).doParse(CInt(Val(value)), UppData.sLength)
        End Function
        Protected Overrides Function GetValueDisplayText(value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return Me.CreateParamMask_InputTextBoxValue(0, True)
        End Function

        ''' <summary>
        ''' Returnr range of valid values for this param. If ranges are not used for this param nothing is returned.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeF As Structures.RangeF
            Get
                ' Valid port numbers run from 1024 to 65535, the top of the 16-bit TCP port range.
                Return New Structures.RangeF(1024, 65535)
            End Get
        End Property
        Public Overrides ReadOnly Property ParamSupported As Boolean
            Get
                ' Unsupported when there is no device, no port, or the port is not an adapter
                ' port; otherwise the adapter's DataportSupported flag decides.
                If Me.Device Is Nothing OrElse Me.Device.PORT Is Nothing OrElse Me.Device.PORT.IsTCP_DALDATOR = False Then Return False
                Return Me.Device.PORT.ToTCP_DALDATOR.DataportSupported
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamUnit As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property ParamMaskEnabled As Boolean
            Get
                If DaldatorDevice_Tcp Is Nothing Then Return False
                ' Editable only in stream mode 0; any other mode, or a missing TCP device,
                ' disables the mask.
                Return DaldatorDevice_Tcp.Param_StreamMode.ParamValueToInteger = 0
            End Get
        End Property


        Public ReadOnly Property DaldatorDevice_Tcp As DaldatorTcpPortParamDevice
            Get
                ' Returns the base Device as a DaldatorTcpPortParamDevice, or Nothing when there
                ' is no device.
                Return Me.Device
            End Get
        End Property
        Public ReadOnly Property uppData_DP As TIDataEt
            Get
                Return UppData
            End Get
        End Property

        Property SampleTime As Integer
            Get
                Return ParamValueToObject()
            End Get
            Set(value As Integer)
                ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
