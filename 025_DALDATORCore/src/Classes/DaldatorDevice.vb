' Models one Daldator device reached over a COM or TCP port as a list of parameter objects that
' each own their command data. The constructor creates every parameter with this device as owner
' and fills ParamList in a fixed order, which ConnectDevice then follows to load them. Reads and
' uploads both go through SendRequest, which builds the request from the device address and the
' parameter's command parts, sends it under the _obj lock and judges the answer. Discovery first
' expands a port into sub-ports (TCP by broadcast search) and then hands each port to a COM or TCP
' discover helper. The header load reads identity parameters in sequence and adopts the address
' the device reports.
Namespace Classes
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
	Public Class DaldatorDevice
		Inherits Device

		''' <summary>
		''' Filled as name, article number, serial number; e.g. "X", "123", "456" gives "X / ANo 123
		''' / SNo 456".
		''' </summary>
		Protected Friend Const DisplayTextFormat As String = "{0} / ANo {1} / SNo {2}"
		''' <summary>
		''' Lock object shared by the TCP sub-port search and SendRequest, so this device sends one
		''' request at a time and does not search while sending.
		''' </summary>
		Friend _discover As New Discover
		Friend _deviceBaudrate As Integer
		Friend _deviceAddress As String

		''' <summary>
		''' Each parameter field is created in the three-argument constructor with this device as
		''' its owner; with the parameterless constructor they all stay Nothing.
		''' </summary>
		Public DeviceID As DaldatorParam_ve_DeviceID
		Public DeviceSerialnumber As DaldatorParam_sn_DeviceSerialnumber
		Public DeviceArticleNumber As DaldatorParam_bn_DeviceArtikelNumber
		Public DeviceName As DaldatorParam_na_DeviceName
		Public DeviceIP As DaldatorParam_ip
		Public DeviceSensors1 As DaldatorParam_oc_DeviceSensors
		Public DeviceFirmwareVersion As DaldatorParam_DeviceFirmwareVersion
		Public DeviceHwSate As DaldatorParam_sc_HwState
		Public Discover600 As DaldatorParam_os_600Discover
		Public DeviceAddress_ga As DaldatorParam_ga_DeviceAddress
		Public DeviceBaudrate_br As DaldatorParam_br_DeviceBaudrate
		Public Device600OpMode As DaldatorParam_ob_600OpMode
		Public TemperatureUnit As DaldatorParam_fh_TemperatureUnit
		Public t90 As UPP.DaldatorParam_t90
		Public tCL As UPP.DaldatorParam_tCL
		Public Emisivity As DaldatorParam_em_Emisivity
		Public Trans As DaldatorParam_et_trans
		Public KeyLock As UPP.DaldatorParam_lk_KeyLock
		Public SensorAutoAddressing As UPP.DaldatorParam_AA_SensorAutoAddressing
		Public SensorAddressing As UPP.DaldatorParam_AD_SensorAddressing
		Public DeviceInterface As DaldatorParam_in_DeviceInterface
		Public DeviceLabel As DaldatorParam_bz_DeviceLabel
		Public RawValue As DaldatorParam_rw_RawValue
		Public Temperature As DaldatorParam_ms_Temperature
		Public TemperatureTotalRange As DaldatorParam_mb_TempTotalRange
		Public TemperatureSubRange As DaldatorParam_me_m1_TempSubRange
		Public TempRepeate As DaldatorParam_rp_TempRepeate
		Public ut As DaldatorParam_ut_ut
		Public TempOnFaulty As DaldatorParam_of_OnFaulty
		Public Tint As DaldatorParam_gt_DeviceTint
		Public RawTint As DaldatorParam_gs_DeviceRawTint
		Public OUT As UPP.DaldatorParam_as_OUT
		Public OUTs As UPP.DaldatorParam_assn_OUT_List
		Public OUTRef As DaldatorParam_ax_OUTref
		Public OutRefs As UPP.DaldatorParam_axsn_OutRef_List
		Public Sp1Ref As DaldatorParam_sx_Sp1Ref
		Public Sp1Refs As UPP.daldatorParam_sxsn_Sp1Ref_List
		Public Sp1Source As DaldatorParam_ss_Sp1Source
		Public Sp1Sources As UPP.daldatorParam_sssn_Sp1Source_List
		Public Sp1Temp As DaldatorParam_s1_Sp1Temp
		Public Sp1Temps As UPP.daldatorParam_s1sn_Sp1Temp_List
		Public Sp1Hyst As DaldatorParam_hl_Sp1Hyst
		Public Sp1Hysts As UPP.daldatorParam_hlsn_Sp1Hyst_List
		Public Sp1Mode As DaldatorParam_t1_Sp1Mode
		Public Sp1Modes As UPP.daldatorParam_t1sn_Sp1Mode_List
		Public SP1_STATE As DaldatorParam_sh_Sp1State
		Public Sp1States As UPP.daldatorParam_shsn_Sp1State_List

		Public DisplayRotation As UPP.DaldatorParam_ro_DisplayRotation
		Public SensorAddress As UPP.DaldatorParam_ga_SensorAddresse
		Friend _obj As New Object

		''' <summary>
		''' DebuggerDisplay on the class shows this value.
		''' </summary>
		Public Overrides Function ToString() As String
			Return MyBase.ToString()
		End Function

		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Asks for the address first, offering "00", then the baud rate.
		''' </summary>
		Public Sub New(port As INTERFACEs.IPORT)
			' Cancelling the baud rate prompt returns an empty string; that, or any answer that is not
			' a whole number, keeps the offered 19200.
			Me.New(port, InputBox("Address", "New Daldator Device", "00"), BaudrateOrDefault(InputBox("Baudrate", "New Daldator Device", "19200")))
		End Sub

		Private Shared Function BaudrateOrDefault(answer As String) As Integer
			Dim baudrate As Integer
			Return If(Integer.TryParse(answer, baudrate), baudrate, 19200)
		End Function

		''' <summary>
		''' Address and baud rate go through the properties so SetNewSetting handles them before any
		''' parameter exists.
		''' </summary>
		Public Sub New(port As INTERFACEs.IPORT, deviceAddress As String, deviceBaudrate As Integer)
			MyBase.New(port)

			Me.TreeNodeTemplate = New DaldatorDiscoverTreeNode
			Me.DeviceAddress = deviceAddress
			Me.DeviceBaudrate = deviceBaudrate


			DeviceID = New DaldatorParam_ve_DeviceID(Me)
			DeviceSerialnumber = New DaldatorParam_sn_DeviceSerialnumber(Me)
			DeviceArticleNumber = New DaldatorParam_bn_DeviceArtikelNumber(Me)
			DeviceName = New DaldatorParam_na_DeviceName(Me)
			DeviceIP = New DaldatorParam_ip(Me)
			DeviceSensors1 = New DaldatorParam_oc_DeviceSensors(Me)
			DeviceFirmwareVersion = New DaldatorParam_DeviceFirmwareVersion(Me)
			DeviceHwSate = New DaldatorParam_sc_HwState(Me)
			Discover600 = New DaldatorParam_os_600Discover(Me)
			DeviceAddress_ga = New DaldatorParam_ga_DeviceAddress(Me)
			DeviceBaudrate_br = New DaldatorParam_br_DeviceBaudrate(Me)
			TemperatureUnit = New DaldatorParam_fh_TemperatureUnit(Me)
			DeviceInterface = New DaldatorParam_in_DeviceInterface(Me)
			KeyLock = New UPP.DaldatorParam_lk_KeyLock(Me)
			SensorAddressing = New UPP.DaldatorParam_AD_SensorAddressing(Me)
			SensorAutoAddressing = New UPP.DaldatorParam_AA_SensorAutoAddressing(Me)
			Device600OpMode = New DaldatorParam_ob_600OpMode(Me)
			t90 = New UPP.DaldatorParam_t90(Me)
			tCL = New UPP.DaldatorParam_tCL(Me)
			Emisivity = New DaldatorParam_em_Emisivity(Me)
			Trans = New DaldatorParam_et_trans(Me)
			DeviceLabel = New DaldatorParam_bz_DeviceLabel(Me)
			TemperatureTotalRange = New DaldatorParam_mb_TempTotalRange(Me)
			TemperatureSubRange = New DaldatorParam_me_m1_TempSubRange(Me)
			RawValue = New DaldatorParam_rw_RawValue(Me)
			Temperature = New DaldatorParam_ms_Temperature(Me)
			TempRepeate = New DaldatorParam_rp_TempRepeate(Me)
			ut = New DaldatorParam_ut_ut(Me)
			TempOnFaulty = New DaldatorParam_of_OnFaulty(Me)
			Tint = New DaldatorParam_gt_DeviceTint(Me)
			RawTint = New DaldatorParam_gs_DeviceRawTint(Me)
			SensorAddress = New UPP.DaldatorParam_ga_SensorAddresse(Me)

			'OUTs
			OUT = New UPP.DaldatorParam_as_OUT(Me)
			' List parameters are indexed from zero below, while the group markers are numbered
			' from one.
			OUTs = New UPP.DaldatorParam_assn_OUT_List(Me)
			OUTRef = New DaldatorParam_ax_OUTref(Me)
			OutRefs = New UPP.DaldatorParam_axsn_OutRef_List(Me)
			Sp1Mode = New DaldatorParam_t1_Sp1Mode(Me)
			Sp1Modes = New UPP.daldatorParam_t1sn_Sp1Mode_List(Me)
			Sp1Ref = New DaldatorParam_sx_Sp1Ref(Me)
			Sp1Refs = New UPP.daldatorParam_sxsn_Sp1Ref_List(Me)
			Sp1Source = New DaldatorParam_ss_Sp1Source(Me)
			Sp1Sources = New UPP.daldatorParam_sssn_Sp1Source_List(Me)
			Sp1Temp = New DaldatorParam_s1_Sp1Temp(Me)
			Sp1Temps = New UPP.daldatorParam_s1sn_Sp1Temp_List(Me)
			Sp1Hyst = New DaldatorParam_hl_Sp1Hyst(Me)
			Sp1Hysts = New UPP.daldatorParam_hlsn_Sp1Hyst_List(Me)

			'States
			SP1_STATE = New DaldatorParam_sh_Sp1State(Me)
			Sp1States = New UPP.daldatorParam_shsn_Sp1State_List(Me)

			DisplayRotation = New UPP.DaldatorParam_ro_DisplayRotation(Me)

			' ParamList order is the order ConnectDevice loads in: header parameters, then
			' settings, then measurements, then the OUT and SP1 groups, then the display rotation.
			ParamList.Add(DeviceID)
			ParamList.Add(DeviceName)
			ParamList.Add(DeviceSerialnumber)
			ParamList.Add(DeviceArticleNumber)
			ParamList.Add(DeviceFirmwareVersion)
			ParamList.Add(DeviceHwSate)
			ParamList.Add(DeviceIP)
			ParamList.Add(Discover600)
			ParamList.Add(DeviceLabel)

			ParamList.Add(SensorAddress)
			ParamList.Add(DeviceAddress_ga)
			ParamList.Add(SensorAddressing)
			ParamList.Add(SensorAutoAddressing)
			ParamList.Add(DeviceBaudrate_br)
			ParamList.Add(TemperatureUnit)
			ParamList.Add(TempRepeate)
			ParamList.Add(TempOnFaulty)
			ParamList.Add(t90)
			ParamList.Add(tCL)
			ParamList.Add(Emisivity)
			ParamList.Add(Trans)
			ParamList.Add(KeyLock)
			ParamList.Add(DeviceInterface)

			ParamList.Add(TemperatureTotalRange)
			ParamList.Add(TemperatureSubRange)
			ParamList.Add(Temperature)
			ParamList.Add(Tint)
			ParamList.Add(ut)

			'OUtList
			ParamList.Add(OUT)
			ParamList.Add(OUTRef)
			' The group marker without an index comes before the numbered entries; if OUTs is
			' empty the loop does not run and only this marker is added.
			ParamList.Add(New DaldatorParam_Group_OUT(Me))
			' Entry i pairs the i-th OUT with the i-th OutRef, e.g. with two OUTs it adds group 1,
			' OUTs(0), OutRefs(0), group 2, OUTs(1), OutRefs(1); OutRefs must hold at least
			' OUTs.Count items.
			For i As Integer = 1 To OUTs.Count
				ParamList.Add(New DaldatorParam_Group_OUT(Me, i))
				ParamList.Add(OUTs(i - 1))
				ParamList.Add(OutRefs(i - 1))
			Next

			ParamList.Add(Sp1Mode)
			ParamList.Add(Sp1Ref)
			ParamList.Add(Sp1Source)
			ParamList.Add(Sp1Temp)
			ParamList.Add(Sp1Hyst)
			ParamList.Add(New DaldatorParam_Group_SP1(Me))
			' The count comes from Sp1Refs alone, so Sp1Modes, Sp1Sources, Sp1Temps and Sp1Hysts
			' must each hold at least as many items as Sp1Refs.
			For i As Integer = 1 To Sp1Refs.Count
				ParamList.Add(New DaldatorParam_Group_SP1(Me, i))
				ParamList.Add(Sp1Modes(i - 1))
				ParamList.Add(Sp1Refs(i - 1))
				ParamList.Add(Sp1Sources(i - 1))
				ParamList.Add(Sp1Temps(i - 1))
				ParamList.Add(Sp1Hysts(i - 1))
			Next

			ParamList.Add(DisplayRotation)

		End Sub

		''' <summary>
		''' A COM port is its own single sub-port; any port that is neither COM nor TCP gives a
		''' zero-length array.
		''' </summary>
		Public Overrides Function GetDiscoverSubPorts(asyncProgress As DiscoverAsyncProgress, mainPort As INTERFACEs.IPORT, devices As DeviceCollection) As INTERFACEs.IPORT()
			If mainPort.IsCOM Then
				Dim retVal(0) As INTERFACEs.IPORT
				retVal(0) = mainPort
				Return retVal

			ElseIf mainPort.IsTCP Then
				Dim list = New PortCollection
				Dim timeOut = 1000
				If mainPort.ToTCP.IP <> "255.255.255.255" Then
					SyncLock _obj

						' Searches from the port's IP on ports 6600 and 6601, waiting 1000 ms.
						Dim _results = Core.Classes.EtSearch.Broadcast(mainPort.ToTCP.IP, 6600, 6601, timeOut, -1)
						For Each item In _results
							If item.Valid Then
								' Each valid answer becomes a new port of the same runtime type as
								' mainPort, built from the reported IP and port number, so that
								' type needs such a constructor and must be a TcpPort.
								Dim foundPort = DirectCast(Activator.CreateInstance(mainPort.GetType, item.IP, item.Portnumber), TcpPort)
								list.Add(foundPort)
								' Found ports share the caller's device collection.
								foundPort.Devices = devices
							End If
							' Cancellation ends the search early but still returns the ports found
							' so far; leaving the SyncLock by Return releases the lock.
							If asyncProgress.CancellationPending Then
								Return list.ToArray
							End If
						Next

					End SyncLock
				End If
				Return list.ToArray

			Else
				Dim retVal(-1) As INTERFACEs.IPORT
				Return retVal

			End If
		End Function

		''' <summary>
		''' Chooses the discover helper by port kind; a port that is neither COM nor TCP throws
		''' NotSupportedException.
		''' </summary>
		Public Overrides Sub doDiscover(asyncProgress As DiscoverAsyncProgress, port As INTERFACEs.IPORT)
			Dim p As DaldatorDiscoverPort = Nothing
			If port.IsCOM Then
				p = New DaldatorDiscoverCom()
			ElseIf port.IsTCP Then
				p = New DaldatorDiscoverTcp()
			Else
				Throw New NotSupportedException("Port type not supported")
			End If

			p.DiscoverPort(asyncProgress, port)
			p = Nothing
		End Sub

		''' <summary>
		''' ConnectDevice Loads the Parameters from Device.
		''' </summary>
		Public Overrides Function ConnectDevice() As Structures.PortResponse
			' Opens the port only if it is closed, then loads every supported parameter in
			' ParamList order; the load results are not checked.
			If Not PORT.IsOpen Then PORT.Open()
			For Each p In ParamList
				If p.ParamSupported Then
					Dim retVal = p.LoadParam()
				End If
			Next
		End Function

		''' <summary>
		''' The Device Header are: DeviceID, DeviceSerial, DeviceArtNo, DeviceName, DeviceFirmwareVersion, DeviceStateCode, DeviceAddress, DeviceSensor1 
		''' </summary>
		Protected Overrides Function doLoadDeviceHeader(timeout As Integer) As Structures.PortResponse
			' Each load runs only if every earlier one succeeded; the first failure falls through
			' to the FAILED response.
			If DeviceID.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
				If DeviceSerialnumber.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
					If DeviceArticleNumber.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
						If DeviceName.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
							If DeviceFirmwareVersion.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
								' Or evaluates both sides, so the hardware state and sensor loads
								' are still sent, but their results cannot stop the chain.
								If True Or DeviceHwSate.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
									If True Or DeviceSensors.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
										If DeviceAddress_ga.LoadParam().Result = Enums.PortRequestResult.SUCCESS Then
											' Adopts the address the device reports, so later
											' requests are prefixed with it instead of the address
											' typed in.
											DeviceAddress = DeviceAddress_ga.uppData_ga.DeviceAddress
											Return New Structures.PortResponse("", Enums.PortRequestResult.SUCCESS)
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If
			Return New Structures.PortResponse("", Enums.PortRequestResult.FAILED)
		End Function

		Protected Friend Function TrySendRequest(daldatorParam As UPP.DaldatorParam) As Structures.PortResponse
			Return Nothing
		End Function

		''' <summary>
		''' The upload flag is cleared in Finally, so an exception from SendRequest does not leave
		''' the device marked as uploading.
		''' </summary>
		Protected Overrides Function doUploadParam(param As INTERFACEs.IPARAM) As Structures.PortResponse
			Statemachine.DeviceStateIsUpload = True
			Try
				Return Me.SendRequest(param, True)
			Finally
				Statemachine.DeviceStateIsUpload = False
			End Try
		End Function

		''' <summary>
		''' State of the device: DeviceStateIsUpload is True while an upload is sent.
		''' </summary>
		Public ReadOnly Statemachine As New DaldatorDeviceStatemachine

		''' <summary>
		''' The device ID read from the device ("ve").
		''' </summary>
		Public ReadOnly Property ID As Integer
			Get
				Return DeviceID.ID
			End Get
		End Property
		''' <summary>
		''' A read: the command is sent without CMD_add and the answer is parsed into the
		''' parameter's data.
		''' </summary>
		Protected Overrides Function doLoadParam(param As INTERFACEs.IPARAM) As Structures.PortResponse
			Return Me.SendRequest(param, False)
		End Function

		''' <summary>
		''' Generate the right command with Protocol for send in port.SendRequest
		''' </summary>
		Protected Overridable Function SendRequest(param As INTERFACEs.IPARAM, bUpload As Boolean) As Structures.PortResponse
			' The whole exchange, from setting the baud rate to reading the answer, runs under
			' _obj, so two requests from this device never interleave.
			SyncLock _obj

				' Sets the baud rate before every request, so the COM port runs at this device's
				' rate whatever an earlier request left it at.
				If Me.PORT.IsCOM Then Me.PORT.ToCOM.Baudrate = DeviceBaudrate
				If Not TypeOf param Is INTERFACEs.IPARAM Then Throw New NotSupportedException("param")
				Dim daldatorParam = DirectCast(param, UPP.DaldatorParam)
				' The command parts all come from UppData, so a parameter without it cannot be
				' sent.
				If daldatorParam.UppData Is Nothing Then Throw New ExNullParamException("daldatorParam.UppData")

				Dim cmd = String.Format("{0}{1}{2}", daldatorParam.UppData.CMD_pre, daldatorParam.UppData.CMD, daldatorParam.UppData.CMD_post)
				If bUpload Then cmd = String.Format("{0}{1}", cmd, daldatorParam.UppData.CMD_add)
				' With address "01", command parts "em" and upload value "0.95", the request is
				' "01em0.95" followed by PortWriteAtEnd; a read leaves out the value.
				Dim req = String.Format("{0}{1}{2}", DeviceAddress, cmd, daldatorParam.PortWriteAtEnd)

				Dim retVal = SendRequest__core(req, daldatorParam.PortReadTo, daldatorParam.PortReadTimeout)
				' An upload counts only if the device answers "ok"; a read counts only if the
				' answer is neither "no" nor "ok", and it is then handed to UppData.TryParse to
				' fill the parameter.
				If retVal.Result = Enums.PortRequestResult.SUCCESS Then
					If bUpload Then
						If retVal.Answer_ok Then Return retVal
					ElseIf Not (retVal.Answer_no OrElse retVal.Answer_ok) Then
						If daldatorParam.UppData.TryParse(retVal.Answer) Then
							Return retVal
						Else
							Return retVal
						End If
					End If
				End If
				' An upload not answered "ok", or a read answered "no"/"ok", is a failed request.
				Return New Structures.PortResponse(retVal.Answer, Enums.PortRequestResult.FAILED)

			End SyncLock
		End Function
		''' <summary>
		''' The single point where the request string reaches the port, overridable so a subclass
		''' can change the transport.
		''' </summary>
		Protected Friend Overridable Function SendRequest__core(req As String, portReadTo As String, portReadTimeout As Integer) As Structures.PortResponse
			Return Me.PORT.SendRequest(req, portReadTo, portReadTimeout)
		End Function

#Region "Overrides"
		''' <summary>
		''' Offers one COM and one Daldator TCP port as templates.
		''' </summary>
		Public Overrides ReadOnly Property PortTemplates As INTERFACEs.IPORT()
			Get
				Dim liste(1) As INTERFACEs.IPORT
				liste(0) = New ComPort
				liste(1) = New DaldatorTcpPort
				Return liste
			End Get
		End Property
		Public Overrides ReadOnly Property DisplayText As String
			Get
				Dim retVal As String
				' The COM text uses the address read back into the ga parameter, while the TCP
				' text uses the DeviceAddress property.
				If Me.PORT.IsCOM Then
					retVal = String.Format("{0} / {1}", Me.DeviceBaudrate, Me.DeviceAddress_ga.uppData_ga.DeviceAddress)

				ElseIf Me.PORT.IsTCP Then
					retVal = String.Format("{0}", Me.DeviceAddress)
				Else
					retVal = "PORT??"
				End If
				' The port part is kept only once the header is loaded; before that, this text
				' alone is shown.
				If Me.DeviceHeaderLoaded Then
					retVal = String.Format(DisplayTextFormat, DeviceName.DeviceName, DeviceArticleNumber.DeviceArticleNumber, DeviceSerialnumber.DeviceSerialNumber) & ", " & retVal
				Else
					retVal = "DEVICE HEADER NOT LOADED"
				End If

				Return retVal
			End Get
		End Property

		Public Overrides Property DeviceImage As Bitmap
			Get
				' An image set on the base wins; otherwise one is chosen from the device ID on
				' each get and not stored, and an ID with no case gets the unknown image.
				If MyBase.DeviceImage Is Nothing Then
					' Before the constructor with a port has run, DeviceID is Nothing and the base
					' value is returned.
					If Not Me.DeviceID Is Nothing Then
						Select Case Me.DeviceID.ID
							Case Enums.E_daldator_ID.p4, Enums.E_daldator_ID.p4a
								Return Global.DALDATOR.Core.My.Resources.Pulsar4_x80
							Case Enums.E_daldator_ID.p140, Enums.E_daldator_ID.p140_2step
								Return Global.DALDATOR.Core.My.Resources.Serie140_x80
							Case Enums.E_daldator_ID.p12, Enums.E_daldator_ID.p12a
								Return Global.DALDATOR.Core.My.Resources.Serie12_x80
							Case Enums.E_daldator_ID.p561
								Return Global.DALDATOR.Core.My.Resources.Serie600_x80
							Case Else
								Return Global.DALDATOR.Core.My.Resources.unknown_x78
						End Select
					End If
				End If
				Return MyBase.DeviceImage
			End Get
			Set(value As Bitmap)
				MyBase.DeviceImage = value
			End Set
		End Property

		Public Overrides Property ToolTipText As String
			Get
				' Falls back to DisplayText until a tooltip is set, so it follows header loading.
				If MyBase.ToolTipText Is Nothing Then
					Return DisplayText
				Else
					Return MyBase.ToolTipText
				End If
			End Get
			Set(value As String)
				MyBase.ToolTipText = value
			End Set
		End Property

#End Region

#Region "Properties"
		Public Property DeviceAddress As String
			Get
				Return _deviceAddress
			End Get
			Set(value As String)
				SetNewSetting(_deviceAddress, value)
			End Set
		End Property

		Public Property DeviceBaudrate As Integer
			Get
				Return _deviceBaudrate
			End Get
			Set(value As Integer)
				SetNewSetting(_deviceBaudrate, value)
			End Set
		End Property
#End Region

#Region "Device Shorts"
		Public ReadOnly Property IsDA6000 As Boolean
			Get
				Return Me.DeviceID.DeviceID = Enums.E_daldator_ID.DA6000
			End Get
		End Property
		Public ReadOnly Property IsDA6000T As Boolean
			Get
				If Not Me.IsDA6000 Then Return False
				' Firmware major version 45 or higher marks the T variant, e.g. 45.0 is T and 44.9
				' is not.
				Return Me.DeviceFirmwareVersion.FirmwareVersion.Major > 44
			End Get
		End Property
		Public ReadOnly Property IsDA6000C As Boolean
			Get
				' Only a DA6000 that is not the T variant can be C, decided by the article
				' number's last three digits.
				If Not Me.IsDA6000 Then Return False
				If Me.IsDA6000T Then Return False
				Dim artNo = CStr(Me.DeviceArticleNumber.DeviceArticleNumber)
				' E.g. an article number ending in 480 or 490 is C; any other ending is not.
				Return artNo.EndsWith("480") OrElse artNo.EndsWith("490")
			End Get
		End Property
		Public ReadOnly Property IsPIController As Boolean
			Get
				' True for both PI6000 and PI6000N.
				Select Case Me.DeviceID.DeviceID
					Case Enums.E_daldator_ID.PI6000, Enums.E_daldator_ID.PI6000N
						Return True
					Case Else
						Return False
				End Select
			End Get
		End Property
		Public ReadOnly Property IsPI6000 As Boolean
			Get
				Select Case Me.DeviceID.DeviceID
					Case Enums.E_daldator_ID.PI6000
						Return True
					Case Else
						Return False
				End Select
			End Get
		End Property
		Public ReadOnly Property IsPI6000N As Boolean
			Get
				Select Case Me.DeviceID.DeviceID
					Case Enums.E_daldator_ID.PI6000N
						Return True
					Case Else
						Return False
				End Select
			End Get
		End Property
#End Region

		''' <summary>
		''' Exposes the sensors parameter through the base interface; the header load reads it
		''' through this property.
		''' </summary>
		Public Overrides ReadOnly Property DeviceSensors As INTERFACEs.IPARAM
			Get
				Return DeviceSensors1
			End Get
		End Property

	End Class


	''' <summary>
	''' Holds the upload flag that doUploadParam sets for the length of one upload.
	''' </summary>
	Public Class DaldatorDeviceStatemachine
		Public DeviceStateIsUpload As Boolean
	End Class
End Namespace
