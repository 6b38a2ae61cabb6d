' Supplies the device model name as a read-only parameter. For many device IDs the name comes from
' a fixed table in this class; the resulting text is wrapped in a successful response and parsed
' through the naData object, just like a device answer. A second list of IDs is passed on to the
' inherited two-argument doLoadParam instead. The class also listens for uploads of the device's
' label parameter and copies that value into a label in its own mask.
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DaldatorParam_na_DeviceName
    Inherits DaldatorParam__commonUpLoad

    Public Sub New(ByVal device As DaldatorDevice)
      ' The base receives a naData instance; UppData_na later casts UppData back to this type.
      MyBase.New(device, New DALDATOR.Core.UPP.naData)
      Me.ParamText = "Name"
    End Sub

    Protected Overrides Sub OnDeviceParamUploaded(sender As Object, e As EventArgs.ParamLoadEventArgs)
      ' Reference comparison: reacts only when the uploaded parameter is this device's DeviceLabel
      ' object itself.
      If e.Param Is e.Param.Device.ToDaldatorDevice.DeviceLabel Then
        If Not ParamSupported Then Exit Sub
        ' Uploads for a different sensor or sensor selection are ignored, so only the matching
        ' mask is updated.
        If e.Param.Sensornumber <> Me.Sensornumber Then Exit Sub
        If e.Param.SelectedSensornumber <> Me.SelectedSensornumber Then Exit Sub

        ' Writes only when the mask has exactly five controls and the fifth (index 4) is a Label;
        ' otherwise nothing changes.
        If ParamMask.Controls.Count = 5 Then
          If TypeOf (ParamMask.Controls(4)) Is Label Then
            ParamMask.Controls(4).Text = CType(e.Param.ParamValue, String)
          End If
        End If
      End If
    End Sub

    Protected Overrides Function doLoadParam(e As ParamLoadData) As Structures.PortResponse
      Dim PortResponse As New PortResponse
      ' Unmatched IDs keep "Unknown", which is still returned as a successful load.
      Dim Text As String = "Unknown"
      Dim Handled As Boolean = False

      Select Case DeviceID
        Case Val("01")
          Text = "IS 10; IGA 10"
        Case Val("02")
          Text = "IP 10"
        Case Val("04")
          Text = "IS 10L; IGA 10L"
        Case Val("05")
          Text = "ISQ 10-LO"

        Case "11"
          Text = "IS/IGA 100/120"
        Case "12"
          Text = "IP 120"
        Case "14"
          Text = "IS 100L; IGA 100L"
        Case "16"
          Text = "IE 120"
        Case "17"
          Text = "IE 120/5"

        Case "51"
          Text = "IS 5"
        Case "52"
          Text = "IGA 5"
        Case "53"
          Text = "IS 300; IGA 300"
        Case "54"
          Text = "ISQ 5; ISR 50-LO"
        Case "57"
          Text = "IS 5-F"

        Case "70"
          Text = "IN 5 plus; IN 200 (IKN)"
        Case "71"
          Text = "IN 5/5 plus; IN 200/5"
        Case "72"
          Text = "IN 5/4 plus; IN 200/4"
        Case "73"
          Text = "IN 5/x plus"
        Case "75"
          Text = "IN 500"

        Case "80"
          ' For ID 80 the variant flags are checked in this order; if none is set the name stays
          ' "Unknown".
          If Me.DaldatorDevice.IsDA6000T Then
            Text = "DA 6000-T"
          ElseIf Me.DaldatorDevice.IsDA6000C Then
            Text = "DA 6000-C"
          ElseIf Me.DaldatorDevice.IsDA6000 Then
            Text = "DA 6000"
          End If

        Case "86"
          Text = "KPE 660/5"

        Case "97"
          Text = "IS 210"
        Case "98"
          Text = "IGA 210"

        ' These IDs set Handled so the fixed-text path below is skipped and the inherited load
        ' result is returned as is.
        Case 25, 28, 83, 90, 26, 27, 81, 82, "03", "06", "07", "55", 56, "60", "61", "63", 65, "64", 74, "76", "77", "78", "79", 84, 88, "85", 87, 45
          Handled = True
          PortResponse = doLoadParam(e, False)
      End Select

      If Not Handled Then
        ' The table text is wrapped as a successful answer and parsed, so DeviceName is read from
        ' naData the same way as a real answer.
        PortResponse = New Structures.PortResponse(Text, Enums.PortRequestResult.SUCCESS)
        UppData_na.TryParse(PortResponse.Answer)
        e.SetLoadedParam(UppData_na.DeviceName)
      End If
      Return PortResponse
    End Function

    Public Overrides Function doUploadParam(e As ParamUploadData) As Structures.PortResponse
      Return ThrowNotSupportedException(Nothing)
    End Function

    Protected Overrides Function GetValueMaskObject(value As Object) As Object
      Return value
    End Function

    Protected Overrides Function GetValueDisplayText(value As Object) As String
      Return CType(GetValueMaskObject(value), String)
    End Function

    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        ' ID 45 is always supported; 84 and 88 only on sensor 0; any other ID when it is positive.
        Select Case DeviceID
          Case 45
            Return True
          Case 84, 88, 45
            Return Sensornumber = 0
          Case Else
            Return DeviceID > 0
        End Select
      End Get
    End Property

    Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
      Get
        Return True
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

    Public ReadOnly Property UppData_na() As DALDATOR.Core.UPP.naData
      Get
        Return CType(Me.UppData, DALDATOR.Core.UPP.naData)
      End Get
    End Property

    Public Property DeviceName() As String
      Get
        Return CType(Me.ParamValueToObject, String)
      End Get
      Set(ByVal value As String)
        ' Writes straight into the stored parameter value, bypassing any device request.
        Me.ParamValueToObject = value
      End Set
    End Property
  End Class
End Namespace
