' An SP1 hysteresis value parameter built on an hlData record, plus a list of eight numbered
' variants. Load and upload go through the common base only on device ID 45; otherwise they return
' the not-supported response. When the same port uploads the temperature unit, the SP1 mode or any
' numbered SP1 mode, the parameter reacts. A unit change drops the cached range and reloads the
' value, while a mode change only asks the mask to refresh its state. The unnumbered parameter
' needs exactly one SP1 on the hardware; numbered ones need ANALOG8 and an Sp1Cnt at least their
' number.
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DaldatorParam_hl_Sp1Hyst
    Inherits DaldatorParam__commonUpLoad
    Public Sub New(ByVal device As DaldatorDevice)
      ' Number 0 makes hlData use the unnumbered "hl" command.
      Me.New(device, 0)
    End Sub
    Public Sub New(ByVal device As DaldatorDevice, ByVal nSP1 As Integer)
      ' nSP1 goes both to hlData, where it chooses "hl" or "hls" plus the number, and to
      ' __nOUTPUT, which keys ParamMaskEnabled.
      MyBase.New(device, New DALDATOR.Core.UPP.hlData(nSP1))
      __nOUTPUT = nSP1
      ParamText = "SP1 /HYST"
    End Sub

    Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
      ' Upload events from a device on a different port, compared by display text, are ignored.
      If Me.Device.PORT.DisplayText <> e.Param.Device.PORT.DisplayText Then Exit Sub
      ' Only the device's temperature unit, its SP1 mode, or any numbered SP1 mode parameter pass
      ' this filter. Their empty Case bodies fall through to the checks below.
      Select Case True
        Case e.Param Is Me.DaldatorDevice.TemperatureUnit, e.Param Is Me.DaldatorDevice.Sp1Mode
        Case TypeOf e.Param Is DALDATOR.Core.UPP.DaldatorParam_t1sn_Sp1Mode
        Case Else
          Exit Sub
      End Select
      ' Failed uploads and an unsupported hysteresis parameter leave the value untouched.
      If e.Response.Result <> Enums.PortRequestResult.SUCCESS Then
        Exit Sub
      End If
      If Not ParamSupported Then Exit Sub

      Select Case True
        Case e.Param Is Me.DaldatorDevice.TemperatureUnit
          ' Disable range data to force load values from device
          UppData.RangeUpp.RangeF = Nothing
          ' The reload result is written back into the event args, so the raiser of the event sees
          ' it.
          e.Response = LoadParam()
        Case Else
          ' An SP1 mode change does not reload the value; it only asks the mask to re-evaluate its
          ' enabled or read-only state.
          RaisMaskSetSateRequired()
      End Select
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
      ' Val reads the leading number and CInt rounds it. For example, "12.6" gives 13 and "abc"
      ' gives 0.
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
            ' Example with sensor 0 and Sp1Cnt 1: ANALOG1 or KONVBOX hardware is unsupported,
            ' while ANALOG8, or a variant that is neither of those two, is supported. With Sp1Cnt
            ' 2 the unnumbered parameter is always hidden.
            If Sensornumber = 0 AndAlso _
             (Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG8 OrElse _
             Not (Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant_ANALOG1 OrElse _
             Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant = UPP.scData.Hardware_Variant.KONVBOX)) AndAlso _
             Me.DaldatorDevice.DeviceHwSate.uppData_sc.Sp1Cnt = 1 Then Return True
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
        ' Enablement comes from the class's default indexed property, keyed by the SP number (0
        ' for the unnumbered parameter).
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
        ' The unit is Nothing until both the device and its temperature unit parameter exist;
        ' after that it follows that parameter.
        If Me.DaldatorDevice Is Nothing Then Return Nothing
        If Me.DaldatorDevice.TemperatureUnit Is Nothing Then Return Nothing
        Return Me.DaldatorDevice.TemperatureUnit.TemperatureUnit
      End Get
    End Property
    Public ReadOnly Property UppData_s1() As DALDATOR.Core.UPP.hlData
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
  ''' <summary>
  ''' Entries are numbered 1 to 8 regardless of hardware; each entry's ParamSupported decides
  ''' whether it is shown.
  ''' </summary>
  Public Class daldatorParam_hlsn_Sp1Hyst_List
    Inherits List(Of DaldatorParam_hlsn_Sp1Hyst)
    Public Sub New(ByVal device As Classes.DaldatorDevice)
      For n As Integer = 1 To 8
        Me.Add(New DaldatorParam_hlsn_Sp1Hyst(device, n))
      Next
    End Sub
  End Class
  Public Class DaldatorParam_hlsn_Sp1Hyst
    Inherits Classes.DaldatorParam_hl_Sp1Hyst
    Sub New(ByVal device As Classes.DaldatorDevice, ByVal nSP As Integer)
      MyBase.New(device, nSP)
      __nOUTPUT = nSP
      ' This replaces the base label. For example, nSP 3 gives "SP3 /HYST".
      ParamText = String.Format("SP{0} /HYST", __nOUTPUT)
    End Sub
    Public Overrides ReadOnly Property ParamSupported() As Boolean

      Get
        Select Case DeviceID
          Case 45
            ' Example: ANALOG8 with Sp1Cnt 4 supports SP1 to SP4 and hides SP5 to SP8. Hardware
            ' that is not ANALOG8 hides all eight.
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
