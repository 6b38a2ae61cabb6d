' Base for UPP parameters of DALDATOR devices: before loading, it makes sure the device ID
' parameter is loaded, since sensor addressing and the support checks switch on DeviceID.
' Initialize_pre_post_add prepares a UppData for one request by clearing and rebuilding its
' prefix, suffix and value text. CheckParamUploadFailedException turns FAILED responses into
' exceptions. The class also holds port framing settings that raise a setting-changed event when
' they change, plus SP1 helpers for LUMA masks.
Namespace UPP
Public MustInherit Class DaldatorParam
    Inherits DALDATOR.Core.Classes.Param

    Sub New(ByVal daldatorDevice As DALDATOR.Core.Classes.DaldatorDevice)
        MyBase.New(daldatorDevice)
        ToolTipText = ""
        ParamImage = My.Resources.luma_x16
    End Sub

    Protected __nOUTPUT As Integer = 0

    Public Overrides Function LoadParam() As Core.Structures.PortResponse
        If Me.DaldatorDevice Is Nothing = False Then
            If Me.DaldatorDevice.DeviceID Is Nothing = False Then
                ' Skipped when this parameter is the device ID itself, which would otherwise
                ' recurse; a FAILED ID load is returned without loading this parameter.
                If Me Is Me.DaldatorDevice.DeviceID = False Then
                    If Me.DaldatorDevice.DeviceID.LoadRequired Then
                        Dim xResp = Me.DaldatorDevice.DeviceID.LoadParam
                        If xResp.Result = Core.Enums.PortRequestResult.FAILED Then
                            Return xResp
                        End If
                    End If
                End If
            End If
        End If
        Return MyBase.LoadParam()
    End Function

    Protected Overridable Sub CheckParamUploadFailedException(ByVal resp As Core.Structures.PortResponse)
        If resp.Result = Enums.PortRequestResult.FAILED Then
            ThrowParamUploadFailedException(resp)
        End If
    End Sub
    Protected Sub ThrowParamUploadFailedException(ByVal resp As Core.Structures.PortResponse)
        ' A refused answer (Answer_no) gets its own exception type; any other failure carries the
        ' device answer.
        If resp.Answer_no Then
            Throw New Core.Classes.ParamUploadFailedWithNoException
        End If
        Throw New Core.Classes.ParamUploadFailedException(resp.Answer)
    End Sub

    Protected Function Initialize_pre_post(ByVal uppData As UppData, ByVal nSensor As Integer) As UppData
        ' Loads and range requests pass no value, so CMD_add stays empty.
        Return Initialize_pre_post_add(uppData, nSensor, Nothing)
    End Function

    ''' <summary>
    ''' fügt dem UPPDATA den CMD_pre und CMD_post hinzu die zur Identifizierung 
    ''' des gewünschtne Sensor notwendig sind.
    ''' VALE:1 für den ersten Sensor. 
    ''' </summary>
    Protected Function Initialize_pre_post_add(ByVal uppData As UppData, ByVal nSensor As Integer, ByVal newValue As Object) As UppData
        If nSensor < 0 Then
            ThrowArgumentException("nSensor")
        End If

        ' The same object is mutated and returned, so prefixes, suffixes and value text from
        ' earlier requests are cleared first.
        uppData.CMD_pre = ""
        uppData.CMD_post = ""
        uppData.CMD_add = ""

        If newValue Is Nothing = False Then
            uppData.CMD_add = uppData.ToSend(newValue)
        End If

		' Sensor 0 addresses the device itself and gets no prefix or suffix.
		If nSensor = 0 Then 'Separat Initializad
			Return uppData
		End If


        ' Once the sensor list has a value, a number above its SensorCount is rejected, e.g.
        ' sensor 4 with three sensors.
        If (Me.Device.DeviceSensors.ParamValueIsNotNull AndAlso nSensor > DirectCast(Me.Device.DeviceSensors, Classes.DaldatorParam_oc_DeviceSensors).SensorCount) Then
			ThrowArgumentException("nSensor")
		End If
		Select Case Me.DeviceID
			Case Enums.ControlerDevices.LUMA
				' LUMA addresses by a two-digit prefix, e.g. sensor 3 becomes "03" before the
				' command.
				uppData.CMD_pre = nSensor.ToString("00")
			Case Enums.ControlerDevices.LUMA45
				' "mb" is sent without a sensor suffix on LUMA45.
				Select Case uppData.CMD
					Case "mb"

						Return uppData
				End Select
				' Sensors 1, 2 and 3 map to suffixes r, g and f; any other number throws.
				Select Case nSensor
					Case 1
						uppData.CMD_post = "r"
					Case 2
						uppData.CMD_post = "g"
					Case 3
						uppData.CMD_post = "f"
					Case Else
						ThrowArgumentException("nSensor")
				End Select
			Case Enums.ControlerDevices.LUMA40S
				Select Case uppData.CMD
					Case "mb"
						Return uppData
				End Select
				' LUMA40S only has suffix r for sensor 1; sensors 2 and 3 throw, and other numbers
				' get no suffix.
				Select Case nSensor
					Case 1
						uppData.CMD_post = "r"
					Case 2
						ThrowArgumentException("nSensor")
					Case 3
						ThrowArgumentException("nSensor")
				End Select
			' Other devices get no sensor addressing.
			Case Else

		End Select
        Return uppData
    End Function


    Protected Overrides Function Measure__Answer2MeasuredValue_OnFailed(ByVal e As Core.EventArgs.ParamMeasureEventArgs) As Single
        Return MyBase.Measure__Answer2MeasuredValue_OnFailed(e)
    End Function

    Protected Overrides Function Measure__Answer2MeasuredValue_OnSuccess(ByVal e As Core.EventArgs.ParamMeasureEventArgs) As Single
        ' The answer's display text is parsed; on a parse failure OnFailed is called but its
        ' return value is not used, so the result is whatever e.MeasuredValue holds afterwards.
        e.MeasuredValue = 0
        If Single.TryParse(GetValueDisplayText(e.PortResponse.Answer), e.MeasuredValue) = False Then
            Measure__Answer2MeasuredValue_OnFailed(e)
        End If
        Return e.MeasuredValue
    End Function

    Private _uppData As UppData
    Public Property UppData As UppData
        Get
            Return _uppData
        End Get
        Set(ByVal newValue As UppData)
            ' A setting change is reported only when SetNewParamSetting signals a new value;
            ' subclasses swap UppData per request, so events may fire around each request.
            If SetNewParamSetting(_uppData, newValue) Then
                RaisParamSettingChanged(New Core.EventArgs.ParamSettingChangedEventArgs(Me, Core.Enums.ParamSettingName.DALDATOR_UppData))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each request ends with CR by default.
    ''' </summary>
    Private _portWriteAtEnd As String = vbCr
    Public Overridable Property PortWriteAtEnd() As String
        Get
            Return _portWriteAtEnd
        End Get
        Set(ByVal value As String)
            If SetNewParamSetting(_portWriteAtEnd, value) Then
                RaisParamSettingChanged(New Core.EventArgs.ParamSettingChangedEventArgs(Me, Core.Enums.ParamSettingName.DALDATOR_PortWriteAtEnd))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads stop at CR by default.
    ''' </summary>
    Private _portReadTo As String = vbCr
    Public Overridable Property PortReadTo() As String
        Get
            Return _portReadTo
        End Get
        Set(ByVal value As String)
            If SetNewParamSetting(_portReadTo, value) Then
                RaisParamSettingChanged(New Core.EventArgs.ParamSettingChangedEventArgs(Me, Core.Enums.ParamSettingName.DALDATOR_PortReadTo))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default read timeout passed with each request.
    ''' </summary>
    Private _portReadTimeout As Integer = 2000
    Public Overridable Property PortReadTimeout() As Integer
        Get
            Return _portReadTimeout
        End Get
        Set(ByVal value As Integer)
            If SetNewParamSetting(_portReadTimeout, value) Then
                RaisParamSettingChanged(New Core.EventArgs.ParamSettingChangedEventArgs(Me, Core.Enums.ParamSettingName.DALDATOR_PortReadTimeout))
            End If
        End Set
    End Property

#Region "DaldatorDevice"

    Public Overridable Property DaldatorDevice() As Classes.DaldatorDevice
        Get
            Return Me.Device
        End Get
        Set(ByVal newValue As Classes.DaldatorDevice)
            Me.Device = newValue
        End Set
    End Property

    Public Overridable ReadOnly Property DeviceID() As Integer
        Get
            ' Returns Nothing, which is 0 for Integer, when there is no device or no device ID
            ' parameter.
            If Me.DaldatorDevice Is Nothing Then
                Return Nothing
            End If
            If Me.DaldatorDevice.DeviceID Is Nothing Then
                Return Nothing
            End If
            Return Me.DaldatorDevice.DeviceID.ID

        End Get
    End Property

#End Region

    Public Overrides ReadOnly Property ParamMaskEnabled As Boolean
        Get
            Return True
        End Get
    End Property

#Region "ParamValueIsReadOnly_SP1"
    Protected ReadOnly Property ParamValueIsReadOnly_SP1() As Boolean
        Get
            Select Case Me.DeviceID
                Case Enums.ControlerDevices.LUMA
                    ' On LUMA, SP1 values are read-only for sensors above 0; on other devices they
                    ' are always read-only.
                    Return Me.Sensornumber > 0
                Case Else
                    Return True
            End Select
        End Get
    End Property
#End Region

#Region "ParamMaskEnabled_SP1"
    ''' <summary>
    ''' Default indexer: only LUMA at sensor 0 can enable a mask. It uses Sp1Modes(nSP - 1) for nSP
    ''' above 0 (nSP 2 uses index 1) and Sp1Mode otherwise.
    ''' </summary>
    Default Protected ReadOnly Property ParamMaskEnabled_SP1(ByVal nSP As Integer) As Boolean
        Get
            Select Case Me.DeviceID
                Case Enums.ControlerDevices.LUMA
                    If Me.Sensornumber <> 0 Then
                        Return False
                    End If
                    Dim x As Classes.DaldatorParam_t1_Sp1Mode = Nothing
                    If nSP > 0 Then
                        x = Me.DaldatorDevice.Sp1Modes(nSP - 1)
                    Else
                        x = Me.DaldatorDevice.Sp1Mode
                    End If
                    ' The mode parameter is loaded on demand only while the port is open; with a
                    ' closed port the decision uses its last loaded mode.
                    If x.LoadRequired Then
                        If Me.DaldatorDevice.PORT.IsOpen Then
                            DirectCast(x, DaldatorParam).LoadParam()
                        End If
                    End If
                    ' Only the two listed modes follow the mode parameter's own ParamMaskEnabled;
                    ' every other mode and device ends as False.
                    Select Case x.SP1_OpMode

                        Case Enums.ParamSp1OpMode.D2_or_Sp1_Temperatur,
                             Enums.ParamSp1OpMode.Sp1_Object_Digital_Output
                            Return x.ParamMaskEnabled
                    End Select



                Case Else
            End Select
            Return False

        End Get
    End Property
#End Region


End Class
End Namespace
