' Parameters that talk to the device through a UppData command object. Loading sends a
' sensor-addressed request and parses the answer; uploading formats a new value into CMD_add. The
' base class keeps a default UppData in _uppData, points UppData at a prepared object for each
' request and restores the default afterwards. A LUMA-only discover action reloads the sensor list
' and a chain of SP1 and output parameters when the sensor count changes. A label parameter
' returns fixed names for LUMA45/LUMA40S sensors and uploads on LUMA, wrapping "na" writes in
' KS/KE calibration commands.
Namespace Classes
Public MustInherit Class DaldatorParam__commonUpLoad
    Inherits UPP.DaldatorParam

    ''' <summary>
    ''' Default command object; every load and upload restores UppData to it once its request is
    ''' done.
    ''' </summary>
    Protected _uppData As UPP.UppData
    Public Sub New(ByVal device As DaldatorDevice, ByVal uppData As UPP.UppData)
        MyBase.New(device)
        Me._uppData = uppData
        ' Setting the UppData property raises the DALDATOR_UppData setting-changed event when the
        ' value differs.
        Me.UppData = Me._uppData
    End Sub


    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Core.Structures.PortResponse
        ' The range request is only added while ParamRangeMustBeLoaded reports an all-zero range.
        Return doLoadParam(e, Me.ParamRangeMustBeLoaded)
    End Function

    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As Core.Structures.PortResponse
        Return doUploadParam(e, Me._uppData)
    End Function

    ''' <summary>
    ''' Initialize_pre_post_add mutates uppData_upload in place: it clears prefix and suffix, puts
    ''' the formatted value into CMD_add and adds the sensor address, and the device upload then
    ''' runs with that object as UppData.
    ''' </summary>
    Public Overridable Overloads Function doUploadParam(ByVal e As ParamUploadData, ByVal uppData_upload As UPP.UppData) As Core.Structures.PortResponse
        Me.UppData = Initialize_pre_post_add(uppData_upload, e.Sensornumber, e.Value)
        Dim xResp = Me.Device.UploadParam(Me)
        If xResp.Result = Enums.PortRequestResult.SUCCESS Then
            ' On success the value is confirmed by parsing the sent text CMD_add, not the device's
            ' answer, so CurValue reflects what was written.
            If uppData_upload.TryParse(uppData_upload.CMD_add) Then
                e.SetLoadedParam(uppData_upload.CurValue)
            End If
        End If
        ' Restoring happens before the failure check, so a FAILED response, which throws, does not
        ' leave the prepared object in UppData.
        Me.UppData = Me._uppData
        CheckParamUploadFailedException(xResp)
        Return xResp
    End Function


    ''' <summary>
    ''' Loads the value for the addressed sensor; with bLoadRange its range ("CMD?") first. The
    ''' default command is restored after each request.
    ''' </summary>
    Protected Overloads Function doLoadParam(ByVal e As ParamLoadData, ByVal bLoadRange As Boolean) As Core.Structures.PortResponse
        ' xResp from the range request is overwritten by the value request, so only the value
        ' request's result decides success and is returned.
        Dim xResp As Core.Structures.PortResponse
        If bLoadRange AndAlso Me._uppData.RangeUpp IsNot Nothing Then
            Me.UppData = Initialize_pre_post(Me._uppData.RangeUpp, e.Sensornumber)
            xResp = e.LoadParam
            Me.UppData = Me._uppData
        End If
        Me.UppData = Initialize_pre_post(Me._uppData, e.Sensornumber)
        xResp = e.LoadParam
        Me.UppData = Me._uppData
        ' Both the port result and TryParse of the answer must succeed; a SUCCESS response whose
        ' answer fails to parse still marks the parameter not loaded.
        If xResp.Result = Enums.PortRequestResult.SUCCESS AndAlso Me._uppData.TryParse(xResp.Answer) Then
            e.SetLoadedParam(Me._uppData.CurValue)
        Else
            e.SetParamNotLoaded()
        End If
        Return xResp
    End Function

    Public Overrides ReadOnly Property ParamRangeF As Structures.RangeF
        Get
            ' Nothing is returned when there is no command object or it has no range command.
            If Me._uppData Is Nothing Then
                Return Nothing
            End If
            If Me._uppData.RangeUpp Is Nothing Then
                Return Nothing
            End If
            Return Me._uppData.RangeUpp.RangeF
        End Get
    End Property
    Public Overridable ReadOnly Property ParamRangeMustBeLoaded As Boolean
        Get
            ' True while the range equals RangeF(0,0); doLoadParam(e) then asks for the range
            ' before the value.
            Return Me.ParamRangeF = New Structures.RangeF(0, 0)
        End Get
    End Property

End Class

''' <summary>
''' Discover action for LUMA at device level (sensor 0), triggered through ParamValue and working
''' with the sensor count held in osData.
''' </summary>
Public Class DaldatorParam_os_600Discover
    Inherits DaldatorParam__commonUpLoad
    Sub New(ByVal device As DaldatorDevice)
        MyBase.New(device, New UPP.osData)
        ParamText = "DISCOVER"
    End Sub
    Public Overrides Property ParamValue() As Object
        Get
            Return MyBase.ParamValue
        End Get
        Set(ByVal newValue As Object)
            ' The incoming value is not used; the sensor count is sampled before and after a
            ' LoadParam, and a failed LoadParam throws via CheckParamUploadFailedException.
            Dim xCount As Integer = Me.UppData_os.SensorCount
            CheckParamUploadFailedException(Me.LoadParam)
            ' Only a changed count starts the reload chain: DeviceSensors first, then the SP1 mode
            ' and hysteresis masks are flagged, then Sp1Ref, Sp1Temp, SP1_STATE and OUTRef load in
            ' turn, each only if the previous load succeeded.
            If Me.UppData_os.SensorCount <> xCount Then
                Dim xResp As Structures.PortResponse = Me.DaldatorDevice.DeviceSensors.LoadParam
                If xResp.Result = Enums.PortRequestResult.SUCCESS Then
                    Me.DaldatorDevice.Sp1Mode.RaisMaskSetSateRequired()
                    Me.DaldatorDevice.Sp1Hyst.RaisMaskSetSateRequired()
                    xResp = Me.DaldatorDevice.Sp1Ref.LoadParam
                    If xResp.Result = Enums.PortRequestResult.SUCCESS Then
                        Dim xResp2 As Structures.PortResponse = Me.DaldatorDevice.Sp1Temp.LoadParam
                        If xResp2.Result = Enums.PortRequestResult.SUCCESS Then
                            Dim xResp3 As Structures.PortResponse = Me.DaldatorDevice.SP1_STATE.LoadParam
                            If xResp3.Result = Enums.PortRequestResult.SUCCESS Then
                                Dim xResp4 As Structures.PortResponse = Me.DaldatorDevice.OUTRef.LoadParam
                            End If
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Core.Structures.PortResponse
        ' Only LUMA loads, without a range request; other devices get
        ' Const_PortResponse_notSupported.
        Select Case Me.DeviceID
            Case Enums.ControlerDevices.LUMA
                Return doLoadParam(e, False)
            Case Else
				Return Const_PortResponse_notSupported
		End Select
    End Function

    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As Core.Structures.PortResponse
    	' If ThrowNotSupportedException returns instead of throwing, its result is passed back as
    	' a PortResponse, or Nothing when it returns Nothing.
    	Dim x = ThrowNotSupportedException(Nothing)
    	If x Is Nothing Then
			Return Nothing
		End If
		Return DirectCast(x, Core.Structures.PortResponse)
    End Function

    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
        ' Val takes the leading number of the text and CInt converts it, e.g. "3 Sensors" gives 3
        ' and non-numeric text gives 0.
        Return CInt(Val(value))
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
        ' The integer from GetValueMaskObject is converted implicitly to the display string.
        Return GetValueMaskObject(value)
    End Function
    Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
        Return CreateParamMask_Button("Discover", System.Drawing.ContentAlignment.MiddleLeft)
    End Function


    Public Overrides ReadOnly Property ParamSupported As Boolean
        Get
            Select Case Me.DeviceID
                Case Enums.ControlerDevices.LUMA
                    ' Discovery is a device-level action, so only sensor number 0 is supported.
                    Return Me.Sensornumber = 0
                Case Else
                    Return False
            End Select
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
            Return "Sensors"
        End Get
    End Property
    Public ReadOnly Property UppData_os() As UPP.osData
        Get
            ' Narrowing conversion of UppData; it succeeds while UppData holds the osData passed
            ' in the constructor.
            Return Me.UppData
        End Get
    End Property
    Public ReadOnly Property FoundSensorCount As Integer
        Get
            ' The current parameter value converted to Integer.
            Return Me.ParamValueToObject
        End Get
    End Property

End Class

''' <summary>
''' Label parameter backed by bzData; LUMA loads and uploads it over the port, while LUMA45 and
''' LUMA40S only return fixed per-sensor names.
''' </summary>
Public Class DaldatorParam_bz_DeviceLabel
    Inherits DaldatorParam__commonUpLoad
    Sub New(ByVal device As DaldatorDevice)
        MyBase.New(device, New UPP.bzData)
        ParamText = "Label"
    End Sub

    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Core.Structures.PortResponse
        ' The firmware version and device sensor number are copied onto the bzData before every
        ' load, whichever device branch follows.
        Me.UppData_bz._vs = Me.Device.ToDaldatorDevice.DeviceFirmwareVersion.vs
        Me.UppData_bz._sensor_nr = Me.Device.ToDaldatorDevice.Sensornumber
        Select Case Me.DeviceID
            Case Enums.ControlerDevices.LUMA
                Return doLoadParam(e, False)

            Case Enums.ControlerDevices.LUMA45, Enums.ControlerDevices.LUMA40S
                Dim AbstandssensorName As String = Nothing
                Select Case Me.DeviceID
                    Case Enums.ControlerDevices.LUMA45
                        ' LUMA45 names sensors 1, 2 and 3 as RT, GT and FT; LUMA40S names only
                        ' sensor 1 (RT); no device request is sent for either.
                        Select Case e.Sensornumber
                            Case 1
                                AbstandssensorName = "RT"
                            Case 2
                                AbstandssensorName = "GT"
                            Case 3
                                AbstandssensorName = "FT"
                        End Select

                    Case Enums.ControlerDevices.LUMA40S
                        Select Case e.Sensornumber
                            Case 1
                                AbstandssensorName = "RT"
                        End Select
                End Select
                ' The name is reported as loaded, parsed into UppData and wrapped in a SUCCESS
                ' response; other sensor numbers fall through to the FAILED response below.
                If String.IsNullOrEmpty(AbstandssensorName) = False Then
                    e.SetLoadedParam(AbstandssensorName)
                    UppData.TryParse(AbstandssensorName)
                    Return New Core.Structures.PortResponse(AbstandssensorName, Enums.PortRequestResult.SUCCESS)
                End If
        End Select
        ' The device ID is formatted with two digits, e.g. ID 5 gives "05-ID NOT SUPPORTED".
        Return New Core.Structures.PortResponse(Me.DeviceID.ToString("00") & "-ID NOT SUPPORTED", Enums.PortRequestResult.FAILED)
    End Function
    Private Sub SetStateKalibrierung(ByVal s As String)
        ' The message is the current CMD_pre, left by the last Initialize_pre_post call (e.g. "01"
        ' for LUMA sensor 1), plus the state code, giving "01KS"; it is sent after the device
        ' address and ended with PortWriteAtEnd.
        Dim msg As String = String.Format("{0}{1}", Me.UppData.CMD_pre, s)
        Dim _CMD As String = String.Format("{0}{1}{2}", Me.DaldatorDevice.DeviceAddress, msg, Me.PortWriteAtEnd)
        Me.DaldatorDevice.SendRequest__core(_CMD, Me.PortReadTo, Me.PortReadTimeout)
    End Sub
    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As Core.Structures.PortResponse
        Dim xResp As Core.Structures.PortResponse = Nothing
        Select Case Me.DeviceID
            Case Enums.ControlerDevices.LUMA
                Try
                    ' The branch follows the command of the current UppData: "bz" uploads
                    ' directly, "na" is wrapped in calibration mode, anything else is not
                    ' supported.
                    Select Case Me.UppData.CMD
                        Case "bz"
                            xResp = MyBase.doUploadParam(e)
                        Case "na"
                            'KALLIBRIERMODUS
                            Try
                                SetStateKalibrierung("KS")
                                xResp = MyBase.doUploadParam(e)
                            Finally
                                ' KE is sent in Finally, so calibration mode is left even when the
                                ' upload throws.
                                SetStateKalibrierung("KE")
                            End Try
                        Case Else
                            xResp = ThrowNotSupportedException(Nothing)
                    End Select
                Finally
                    ' On success the new text is mirrored into the device name at sensor 0, or
                    ' into the sensor list at SelectedSensornumber - 1, e.g. selected sensor 2
                    ' writes index 1.
                    If xResp.Result = Enums.PortRequestResult.SUCCESS Then
                        If Me.DaldatorDevice.SelectedSensornumber = 0 Then
                            Me.DaldatorDevice.DeviceName._paramValue = e.Value
                        Else
                            Me.DaldatorDevice.DeviceSensors.ParamValueToStringArray(Me.DaldatorDevice.SelectedSensornumber - 1) = e.Value
                        End If
                    End If
                End Try
            Case Else
                xResp = ThrowNotSupportedException(Nothing)
        End Select
        Return xResp
    End Function

    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
        Return value
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
        Return GetValueMaskObject(value)
    End Function
    Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
        Dim x As System.Windows.Forms.Control = Nothing
        Try
            x = CreateParamMask_TextBox(False)
        Finally
            ' The text box inside the mask container is limited to 16 characters.
            DirectCast(DirectCast(x, DaldatorParamMaskContainer).HostControl, System.Windows.Forms.TextBox).MaxLength = 16
        End Try
        Return x
    End Function
    Public Overrides ReadOnly Property ParamSupported As Boolean
        Get
            Select Case Me.DeviceID
                Case Enums.ControlerDevices.LUMA45, Enums.ControlerDevices.LUMA40S, Enums.ControlerDevices.LUMA
                    If Me.DeviceID = Enums.ControlerDevices.LUMA Then
                        ' LUMA firmware above 0.33 also supports the label at sensor 0; older LUMA
                        ' and LUMA45/LUMA40S support it only above sensor 0, e.g. vs 0.33 at
                        ' sensor 0 gives False.
                        If Me.Device.ToDaldatorDevice.DeviceFirmwareVersion.vs > 0.33 Then
                            Return Me.Sensornumber >= 0
                        End If
                    End If
                    Return Me.Sensornumber > 0
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property ParamValueIsReadOnly As Boolean
        Get
            Select Case Me.DeviceID
                Case Enums.ControlerDevices.LUMA
                    If Me.DeviceID = Enums.ControlerDevices.LUMA Then
                        ' LUMA firmware above 0.33 makes the label editable everywhere; older LUMA
                        ' is read-only only at sensor 0, and every other device is read-only.
                        If Me.Device.ToDaldatorDevice.DeviceFirmwareVersion.vs > 0.33 Then
                            Return False
                        End If
                    End If
                    Return Me.Sensornumber = 0
                Case Else
                    Return True
            End Select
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
    ''' <summary>
    ''' Typed view of UppData; the conversion succeeds only when UppData holds a naData or a type
    ''' derived from it.
    ''' </summary>
    Public ReadOnly Property UppData_na() As UPP.naData
        Get
            Return Me.UppData
        End Get
    End Property
    Public ReadOnly Property UppData_bz() As UPP.bzData
        Get
            Return Me.UppData
        End Get
    End Property
    ''' <summary>
    ''' String view of the parameter value, read and written through ParamValueToObject.
    ''' </summary>
    Public Property DeviceLabel() As String
        Get
            Return Me.ParamValueToObject
        End Get
        Set(ByVal value As String)
            Me.ParamValueToObject = value
        End Set
    End Property
End Class
End Namespace
