' An SP1 temperature value parameter built on an s1Data record, plus a list of eight numbered
' variants. Load and upload reach the common base only on device ID 45; otherwise they return the
' not-supported response. It reacts to same-port uploads of the temperature unit, the SP1
' reference (single or numbered) and the SP1 mode (single or numbered). Unit and reference changes
' drop the cached range and reload the value, while mode changes only refresh the mask state. The
' unnumbered parameter also requires at least one sensor in DeviceSensors1.
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DaldatorParam_s1_Sp1Temp
    Inherits DaldatorParam__commonUpLoad
    Public Sub New(ByVal device As DaldatorDevice)
      Me.New(device, 0)
    End Sub
    Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
      ' nSP1 is handed to s1Data and also stored in __nOUTPUT, which keys ParamMaskEnabled; 0
      ' means the unnumbered parameter.
      MyBase.New(device, New DALDATOR.Core.UPP.s1Data(nSP1))
      __nOUTPUT = nSP1
      ParamText = "SP1 /TEMP"
    End Sub

    Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
      ' Events coming from a device on another port, compared by display text, are ignored.
      If Me.Device.PORT.DisplayText <> e.Param.Device.PORT.DisplayText Then Exit Sub
      ' The filter admits the temperature unit, SP1 mode, SP1 reference and any numbered SP1 mode
      ' or reference parameter. The empty Case bodies let these through to the next checks.
      Select Case True
        Case e.Param Is Me.DaldatorDevice.TemperatureUnit, e.Param Is Me.DaldatorDevice.Sp1Mode
        Case e.Param Is Me.DaldatorDevice.Sp1Ref
        Case TypeOf e.Param Is DALDATOR.Core.UPP.DaldatorParam_t1sn_Sp1Mode
        Case TypeOf e.Param Is DALDATOR.Core.UPP.DaldatorParam_sxsn_Sp1Ref
        Case Else
          Exit Sub
      End Select
      If e.Response.Result <> Enums.PortRequestResult.SUCCESS Then
        Exit Sub
      End If
      If Not ParamSupported Then Exit Sub

      ' Unit and reference uploads fall through to the range reset and reload below. Every other
      ' admitted parameter, the SP1 modes, only refreshes the mask and leaves.
      Select Case True
        Case e.Param Is Me.DaldatorDevice.TemperatureUnit, e.Param Is Me.DaldatorDevice.Sp1Ref
        Case TypeOf e.Param Is DALDATOR.Core.UPP.DaldatorParam_sxsn_Sp1Ref
        Case Else
          RaisMaskSetSateRequired()
          Exit Sub
      End Select

      ' The range is dropped first so the reload rebuilds it, instead of keeping the range from
      ' before the unit or reference change.
      UppData.RangeUpp.RangeF = Nothing
      ' The reload result is passed back to the event raiser through e.Response.
      e.Response = LoadParam()
    End Sub

    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doLoadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doUploadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
      ' Val takes the leading number and CInt rounds it. For example, "-3.4" gives -3 and an empty
      ' string gives 0.
      Return CInt(Val(value))
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
      Return CStr(GetValueMaskObject(value))
    End Function
    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
      Return CreateParamMask_InputTextBoxValue(0, True)
    End Function
    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        Select Case DeviceID
          Case 45
            ' The hardware rule is the same as for hysteresis, but the parameter is supported only
            ' when DeviceSensors1 also reports a sensor count above 0. Qualifying hardware with no
            ' sensors gives False.
            If Sensornumber = 0 AndAlso (Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 OrElse _
            Not (Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG1 OrElse _
            Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant = UPP.scData.Hardware_Variant.KONVBOX)) AndAlso _
            Me.DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt = 1 Then Return Me.DaldatorDevice.DeviceSensors1.SensorCount > 0

            Return False
          Case Else
            Return False
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return ParamValueIsReadOnly_SP1
      End Get
    End Property
    Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
      Get
        ' Mask enablement comes from the default indexed property for the stored SP number.
        Return Me(__nOUTPUT)
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overrides ReadOnly Property ParamUnit() As String
      Get
        ' While the device or its temperature unit parameter is missing, the unit is Nothing.
        If Me.DaldatorDevice Is Nothing Then Return Nothing
        If Me.DaldatorDevice.TemperatureUnit Is Nothing Then Return Nothing
        Return Me.DaldatorDevice.TemperatureUnit.TemperatureUnit
      End Get
    End Property
    Public ReadOnly Property UppData_s1() As DALDATOR.Core.UPP.s1Data
      Get
        Return UppData
      End Get
    End Property
    Public Property SP1_TEMP() As Integer
      Get
        Return CInt(ParamValueToObject)
      End Get
      Set(ByVal value As Integer)
        ParamValueToObject = value
      End Set
    End Property
  End Class
End Namespace

Namespace UPP
  Public Class daldatorParam_s1sn_Sp1Temp_List
    Inherits List(Of DaldatorParam_s1sn_Sp1Temp)
    Public Sub New(ByVal device As Classes.DaldatorDevice)
      ' Entries are numbered 1 to 8; hardware decides later which of them are supported.
      For n As Integer = 1 To 8
        Me.Add(New DaldatorParam_s1sn_Sp1Temp(device, n))
      Next
    End Sub
  End Class
  Public Class DaldatorParam_s1sn_Sp1Temp
    Inherits Classes.DaldatorParam_s1_Sp1Temp
    Sub New(ByVal device As Classes.DaldatorDevice, ByVal nSP As Integer)
      MyBase.New(device, nSP)
      __nOUTPUT = nSP
      ' This replaces the base label. For example, nSP 5 gives "SP5 /TEMP".
      ParamText = String.Format("SP{0} /TEMP", __nOUTPUT)
    End Sub
    Public Overrides ReadOnly Property ParamSupported() As Boolean

      Get
        Select Case DeviceID
          Case 45
            ' Unlike the unnumbered parameter, this check has no sensor-count condition. ANALOG8
            ' with Sp1Cnt 2 supports SP1 and SP2 only.
            If Sensornumber = 0 Then
              If DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 Then If DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt >= Me.__nOUTPUT Then Return True
            End If
            Return False
          Case Else
            Return False
        End Select
      End Get
    End Property
  End Class
End Namespace
