' Models a serial sensor. Its settings are exposed as parameter objects, each created with this
' device as owner, and the constructor rebuilds ParamList from them and fixes the baud rate.
' Discovery sets that rate on a COM port and sends "R0" plus a carriage return up to three times.
' It reports a device when a reply, with every "?" removed, is exactly 8 characters long. Loads of
' commands ending in "?" are answered locally, while other loads and all uploads go through the
' base device. The nested Series600ComPort strips "?" from replies and turns a bare "no" into an
' exception, which the discovery loop swallows as a failed attempt.
Imports System.Threading
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.UPP

Namespace Classes

	Public Class Series600SensorDevice : Inherits DaldatorDevice

		Public RawValue0Param As New Series600Sensor_R0Param(Me)
		Public RawValue1Param As New Series600Sensor_R1Param(Me)

		Public IXParam__IEXC1_EN As New IXParam__IEXC1_EN(Me)
		Public IXParam__IEXC0_EN As New Series600Sensor_IXParam__IEXC0_EN(Me)
		Public IXParam__IEX_IOUT As New IXParam__IOUT(Me)
		Public C0Param__ADC0EN As New C0Param__ADC0EN(Me)
		Public C0Param__ADC0CH As New C0Param__ADC0CH(Me)
		Public C0Param__ADC0CODE As New C0Param__ADC0CODE(Me)
		Public C0Param__ADC0PGA As New C0Param__ADC0PGA(Me)
		Public C0Param__ADC0REF As New C0Param__ADC0REF(Me)
		Public C0Param__AMP_CM As New C0Param__AMP_CM(Me)

		Public OCParam As New Series600Sensor_OCParam(Me)
		Public GCParam As New Series600Sensor_GCParam(Me)
		Public FCParam As New Series600Sensor_FCParam(Me)
		Public ZCParam As New Series600Sensor_ZCParam(Me)
		Public reParam As New Series600Sensor_reParam(Me)

		Public FRParam__CHOPEN As New FRParam__CHOPEN(Me)
		Public FRParam__NOTCH2 As New FRParam__NOTCH2(Me)
		Public FRParam__RAVG2 As New FRParam__RAVG2(Me)
		Public FRParam__SF As New FRParam__SF(Me)
		Public FRParam__AF As New FRParam__AF(Me)
		Public FRParam__fADC As New FRParam__fADC(Me)

		''' <summary>
		''' Creates a new Series600SensorDevice instance.
		''' </summary>
		Public Sub New()
			DeviceName = New DaldatorParam_na_DeviceName(Me)
			DeviceFirmwareVersion = New DaldatorParam_DeviceFirmwareVersion(Me) ' read by ParamPanel; without a device ID it answers itself
			' The list is cleared so that it holds exactly the 23 objects added below, in this
			' order. DeviceFirmwareVersion is assigned but not added.
			ParamList.Clear()
			ParamList.Add(DeviceName)
			ParamList.Add(RawValue0Param)
			ParamList.Add(RawValue1Param)
			ParamList.Add(IXParam__IEXC0_EN)
			ParamList.Add(IXParam__IEXC1_EN)
			ParamList.Add(IXParam__IEX_IOUT)
			ParamList.Add(C0Param__ADC0EN)
			ParamList.Add(C0Param__ADC0CH)
			ParamList.Add(C0Param__ADC0CODE)
			ParamList.Add(C0Param__ADC0PGA)
			ParamList.Add(C0Param__ADC0REF)
			ParamList.Add(C0Param__AMP_CM)
			ParamList.Add(OCParam)
			ParamList.Add(GCParam)
			ParamList.Add(FCParam)
			ParamList.Add(ZCParam)
			ParamList.Add(reParam)
			ParamList.Add(FRParam__CHOPEN)
			ParamList.Add(FRParam__NOTCH2)
			ParamList.Add(FRParam__RAVG2)
			ParamList.Add(FRParam__SF)
			ParamList.Add(FRParam__AF)
			ParamList.Add(FRParam__fADC)
			' doDiscover copies this rate onto a COM port before probing it.
			DeviceBaudrate = 9600
		End Sub

		''' <summary>
		''' Creates a new Series600SensorDevice instance.
		''' </summary>
		''' <param name="port">The port.</param>
		Public Sub New(ByVal port As IPORT)
			' Me.New() runs first, so the parameter list exists before the port is attached.
			Me.New()
			Me.PORT = port
		End Sub

		Public Overrides Function GetDiscoverSubPorts(ByVal asyncProgress As DiscoverAsyncProgress, ByVal mainPort As IPORT, ByVal devices As DeviceCollection) As IPORT()
			Return New IPORT() {mainPort}
		End Function

		Public Overrides Sub doDiscover(ByVal asyncProgress As DiscoverAsyncProgress, ByVal port As IPORT)
			Dim resp As String
			' Open keeps the port's own rate, so a COM port is probed at this device's rate.
			If port.IsCOM Then port.ToCOM.Baudrate = DeviceBaudrate
			' Each of up to three probes waits 10 ms first and reads with a 1000 ms timeout. Only
			' the read sits inside Try, so an exception from Write still propagates.
			For i As Integer = 1 To 3
				Thread.Sleep(10)
				port.Write("R0" + vbCr)
				Try
					resp = port.ReadTo(vbCr, 1000)
					If resp IsNot Nothing Then
						resp = resp.Replace("?", "")
						' For example, a reply "1234ABCD?" becomes "1234ABCD", which is 8
						' characters and counts as found; any other length moves on to the next
						' attempt.
						If resp.Length = 8 Then
							' The found device is a new instance bound to the same port, and Exit
							' For stops further probes.
							asyncProgress.RaisDeviceFound(New DiscoverDeviceCancelEventArgs(New Series600SensorDevice(port), port))
							Exit For
						End If
					End If
				Catch ex As Exception
				End Try
			Next
		End Sub

		Protected Overrides Function doLoadDeviceHeader(ByVal timeout As Integer) As PortResponse
			Return New PortResponse("", PortRequestResult.SUCCESS)
		End Function

		Protected Overrides Function doLoadParam(ByVal param As IPARAM) As PortResponse
			' Commands ending in "?" get a fixed success answer without any port traffic, and all
			' others fall back to the base load.
			If DirectCast(param, DaldatorParam).UppData.CMD.EndsWith("?") Then
				Return New PortResponse("00000000FFFFFFFF", PortRequestResult.SUCCESS)
			End If
			Return MyBase.doLoadParam(param)
		End Function

		Public Overrides Function UploadParam(ByVal param As IPARAM) As PortResponse
			Dim resp As PortResponse = MyBase.UploadParam(param)
			' When the base upload answers with the parameter's CMD_add text, the reply is
			' replaced by a success carrying "ok".
			If resp.Answer = DirectCast(param, DaldatorParam).UppData.CMD_add Then resp = New PortResponse("ok", PortRequestResult.SUCCESS)
			Return resp
		End Function

		Public Overrides ReadOnly Property PortTemplates() As IPORT()
			Get
				Return New IPORT() {New Series600ComPort}
			End Get
		End Property

		Public Overrides ReadOnly Property DisplayText() As String
			Get
				Return "Series 600 Sensor"
			End Get
		End Property

		Public Class Series600ComPort : Inherits ComPort

			Public Sub New()
			End Sub
			Public Sub New(ByVal s As String)
				Portname = s
			End Sub

			Public Overrides Sub Write(ByVal str As String)
				MyBase.Write(str)
			End Sub

			Public Overrides Function ReadTo(ByVal str As String, ByVal timeout As Integer) As String
				Dim total As String = MyBase.ReadTo(str, timeout)
				' Null or empty replies pass through unchanged. Otherwise "?" is removed before
				' the check, so "no?" also raises.
				If String.IsNullOrEmpty(total) = False Then
					total = total.Replace("?", "")
					If total = "no" Then
						Throw New System.Exception("no")
					Else
						SdkLogger.Log(SdkLogTask.adc600Test, "RESP: " & total & " ?-->null")
					End If
				End If
				Return total
			End Function
		End Class
	End Class
End Namespace
