' Three sensor addressing parameters, all active only on device ID 45. An auto-addressing on/off
' switch and an addressing command apply to sensor number 0, and an address selection applies only
' to sensors numbered above 0. Each parameter uses a combo-box mask and maps integer values to
' display texts, with unknown values showing the not-supported answer text. Load and upload pass
' through to the common base on device 45 and return the not-supported response elsewhere. The
' addressing command treats 0 as a no-op and shows a message box after a successful address or
' reset.
Imports DALDATOR.Core.Structures

Namespace UPP

  Public Class DaldatorParam_AA_SensorAutoAddressing
    Inherits Classes.DaldatorParam__commonUpLoad

    Sub New(ByVal device As Classes.DaldatorDevice)
      MyBase.New(device, New AAData)
      ' vbNewLine splits the label across two lines.
      ParamText = "Sensor Auto." & vbNewLine & "Addressing"
    End Sub
    Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doLoadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doUploadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
      ' Val and CInt turn the stored value into an integer, with non-numeric text becoming 0.
      Return CInt(Val(value))
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
      ' 0 shows OFF, both 1 and -1 show ON, and anything else shows the not-supported answer text.
      Select Case GetValueMaskObject(value)
        Case 0 : Return "OFF"
        Case 1 : Return "ON"
        Case -1 : Return "ON"
        Case Else
          Return Const_PortResponse_notSupported.Answer
      End Select
    End Function
    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
      Return CreateParamMask_ComboBox()
    End Function
    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        Select Case DeviceID
          Case 45
            ' This switch is offered only on sensor number 0.
            Return Sensornumber = 0
          Case Else
            Return False
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return False ' For editable ComboBox.
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overrides ReadOnly Property ParamUnit() As String
      Get
        Return ""
      End Get
    End Property
    Public ReadOnly Property UppData_AD() As AAData
      Get
        Return UppData
      End Get
    End Property
    Public Property SensorAutoAddressingEnabled() As Integer
      Get
        ' The stored value is converted implicitly to Integer on return.
        Return Me.ParamValueToObject
      End Get
      Set(ByVal value As Integer)
        Me.ParamValueToObject = value
      End Set
    End Property
  End Class
  Public Class DaldatorParam_AD_SensorAddressing
    Inherits Classes.DaldatorParam__commonUpLoad

    Sub New(ByVal device As Classes.DaldatorDevice)
      MyBase.New(device, New ADData)
      ' The label is split over two lines with vbNewLine.
      ParamText = "Sensor" & vbNewLine & "Addressing"
    End Sub
    Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doLoadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As PortResponse
      Select Case DeviceID
        Case 45
          ' Value 0 ("--") returns a local "ok" success at once, so choosing nothing never reaches
          ' the base upload.
          If e.Value = 0 Then Return New PortResponse("ok", Enums.PortRequestResult.SUCCESS)
          Try
            Dim pr = MyBase.doUploadParam(e)
            ' The message box shows only for a successful 1 (address all) or 2 (reset all). The
            ' response is returned in every case, and the box blocks until it is dismissed.
            If pr.Result = Enums.PortRequestResult.SUCCESS Then
              Select Case e.Value
                Case 1
                  MsgBox("Sensors been addressed successfully", MsgBoxStyle.Information)
                Case 2
                  MsgBox("Sensors been reset successfully", MsgBoxStyle.Information)
              End Select
            End If
            Return pr
          Finally

          End Try
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
      Return CInt(Val(value))
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
      ' These texts are the combo choices: 0 is the idle "--", 1 addresses all sensors and 2
      ' resets them.
      Select Case GetValueMaskObject(value)
        Case 0 : Return "--"
        Case 1 : Return "ADDRESS ALL"
        Case 2 : Return "RESET ALL"
        Case Else
          Return Const_PortResponse_notSupported.Answer
      End Select
    End Function
    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
      Return CreateParamMask_ComboBox()
    End Function
    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        Select Case DeviceID
          Case 45
            Return Sensornumber = 0
          Case Else
            Return False
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return False ' For editable ComboBox.
      End Get
    End Property
    ''' <summary>
    ''' The command can be used only when DeviceSensors1 reports at least one sensor; with no
    ''' sensors the mask is disabled.
    ''' </summary>
    Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
      Get
        Select Case DeviceID
          Case 45
            Return DaldatorDevice.DeviceSensors1.SensorCount > 0
          Case Else
            Return False
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overrides ReadOnly Property ParamUnit() As String
      Get
        Return ""
      End Get
    End Property
    Public ReadOnly Property UppData_AD() As ADData
      Get
        Return UppData
      End Get
    End Property
    ''' <summary>
    ''' This holds the addressing command value (0, 1 or 2 as mapped in GetValueDisplayText), not an
    ''' on/off flag.
    ''' </summary>
    Public Property SensorAutoAddressingEnabled() As Integer
      Get
        Return Me.ParamValueToObject
      End Get
      Set(ByVal value As Integer)
        Me.ParamValueToObject = value
      End Set
    End Property


  End Class
  Public Class DaldatorParam_ga_SensorAddresse
    Inherits Classes.DaldatorParam__commonUpLoad

    Sub New(ByVal device As Classes.DaldatorDevice)
      MyBase.New(device, New gaData_sensor)
      ' This label shows on each numbered sensor entry.
      ParamText = "Address"
    End Sub
    Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doLoadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As PortResponse
      Select Case DeviceID
        Case 45
          Return MyBase.doUploadParam(e)
        Case Else
          Return Const_PortResponse_notSupported
      End Select
    End Function
    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
      Return CInt(Val(value))
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
      ' Example: 0 shows "A0 (NOT ADDRESSED)", 5 shows "A5", and 9 or -1 show the not-supported
      ' answer text.
      Dim address As Integer = CInt(GetValueMaskObject(value))
      Select Case address
        Case 0 : Return "A0 (NOT ADDRESSED)"
        Case 1 To 8 : Return "A" & CStr(address)
        Case Else
          Return Const_PortResponse_notSupported.Answer
      End Select
    End Function
    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
      Return CreateParamMask_ComboBox()
    End Function
    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        Select Case DeviceID
          Case 45
            ' This check is the reverse of the other two: only numbered sensors (sensor number
            ' above 0) get an address entry.
            Return Sensornumber > 0
          Case Else
            Return False
        End Select
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return False ' For editable ComboBox.
      End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overrides ReadOnly Property ParamUnit() As String
      Get
        Return ""
      End Get
    End Property
    Public ReadOnly Property UppData_ga() As gaData_sensor
      Get
        Return UppData
      End Get
    End Property
  End Class
End Namespace
