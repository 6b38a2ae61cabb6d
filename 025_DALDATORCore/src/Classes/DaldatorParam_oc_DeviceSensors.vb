' Builds the list of sensor names as a read-only string-array parameter. For device 45 it first
' loads Discover600 if needed, then requests the sensor count through ocData, retrying on failure.
' It then sends one bzData request per sensor, passing the selected sensor number and the firmware
' parameter's vs value. Devices 84 and 88 use fixed name lists. Any other ID gets an empty list,
' and a synthetic count is parsed into _ocData so SensorCount agrees with the list.
Imports DALDATOR.Core.Structures

Namespace Classes
  Public Class DaldatorParam_oc_DeviceSensors
    Inherits DALDATOR.Core.UPP.DaldatorParam

    ''' <summary>
    ''' Holds the parsed sensor count that SensorCount returns.
    ''' </summary>
    Private _ocData As New DALDATOR.Core.UPP.ocData
    ''' <summary>
    ''' Reused for every per-sensor request; its fields are refreshed before each one.
    ''' </summary>
    Private _bzData As New DALDATOR.Core.UPP.bzData

    Public Sub New(ByVal device As DaldatorDevice)
      MyBase.New(device)
      Me.ParamText = "Sensors"
    End Sub

    Protected Overrides Function doLoadParam(e As ParamLoadData) As Structures.PortResponse
      Dim PortResponse As PortResponse
      Dim SensorNames As New List(Of String)
      Dim R As Integer = 0

      Select Case DeviceID
        Case 45
          ' Discover600 is loaded first when required; its result does not stop the steps that
          ' follow.
          If Me.DaldatorDevice.Discover600.LoadRequired Then
            PortResponse = Me.DaldatorDevice.Discover600.LoadParam
            If PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.FAILED Then
            End If
          End If


          UppData = Me._ocData
          ' A FAILED result increments R and retries while R < 3, so there are at most three
          ' attempts; any other result exits at once.
          Do
            PortResponse = e.LoadParam
            If PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.FAILED Then
              R += 1
              If R < 3 Then
                Continue Do
              End If
            End If
            Exit Do
          Loop

          ' The count is used only if the request succeeded, the answer is neither the no nor the
          ' ok flag, and it parses; otherwise the list stays empty.
          If PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.SUCCESS AndAlso _
          Not PortResponse.Answer_no AndAlso _
          Not PortResponse.Answer_ok AndAlso _
          Me._ocData.TryParse(PortResponse.Answer) Then
            Dim n As Integer
            ' With a count of 2 this makes two requests with n = 1 and 2; a count of 0 makes none
            ' and stores an empty array.
            For n = 1 To Me._ocData.SensorCount
              _bzData._sensor_nr = Device.ToDaldatorDevice.SelectedSensornumber
              ' Taken from the firmware parameter's last parsed answer, so it is 0 if that answer
              ' is missing or unparsable.
              _bzData._vs = Device.ToDaldatorDevice.DeviceFirmwareVersion.vs
              UppData = Initialize_pre_post(Me._bzData, n)
              PortResponse = e.LoadParam
              If PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.SUCCESS Then
                If Me._bzData.TryParse(PortResponse.Answer) Then
                  SensorNames.Add(Me._bzData.Text)
                Else
                  ' An answer that does not parse is kept raw as the name.
                  SensorNames.Add(PortResponse.Answer)
                End If
              Else
                ' A failed sensor read becomes a placeholder such as "<Sensor2>", and the response
                ' is reset to success so one bad sensor does not mark the whole parameter as not
                ' loaded below.
                SensorNames.Add(String.Format("<Sensor{0}>", n))
                PortResponse = New PortResponse("", Enums.PortRequestResult.SUCCESS)
              End If
            Next
          End If
        Case Else
          Dim sensorCount As Integer = 0
          Select Case DeviceID
            Case 84 'AMS2-TRC
              sensorCount = 3
              SensorNames.Add("RT")
              SensorNames.Add("GT")
              SensorNames.Add("FF")
            Case 88 'ACS2
              sensorCount = 1
              SensorNames.Add("RT")
            Case Else
              sensorCount = 0
              SensorNames.Clear()
          End Select
          ' The count is fed through ocData parsing, giving 3 for 84, 1 for 88 and 0 otherwise.
          PortResponse = New PortResponse(sensorCount.ToString, Enums.PortRequestResult.SUCCESS)
          Me._ocData.TryParse(PortResponse.Answer)
      End Select

      ' For device 45 only a failed count request ends here as not loaded; a successful count
      ' answer that is rejected still stores an empty list.
      If PortResponse.Result = DALDATOR.Core.Enums.PortRequestResult.SUCCESS Then
        e.SetLoadedParam(SensorNames.ToArray())
      Else
        e.SetParamNotLoaded()
      End If


      Return PortResponse
    End Function

    Public Overrides Function doUploadParam(e As ParamUploadData) As Structures.PortResponse
      Return ThrowNotSupportedException(Nothing)
    End Function

    Protected Overrides Function GetValueMaskObject(value As Object) As Object
      ' Any string sequence is passed through unchanged; other values become an empty array.
      If TypeOf value Is IEnumerable(Of String) Then
        Return value
      End If
      Return New String() {}
    End Function

    Protected Overrides Function GetValueDisplayText(value As Object) As String
      Dim nameArray = CType(Me.GetValueMaskObject(value), String())
      Dim result As String
      result = String.Empty
      ' Joins the names with ", ", so {"RT","GT","FF"} displays as "RT, GT, FF".
      For Each name In nameArray
        If result Is String.Empty Then
          result = result & name
        Else
          result = result & ", " & name
        End If
      Next
      Return result
    End Function

    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        ' Supported only on sensor 0 of devices 84, 88 and 45.
        Select Case DeviceID
          Case 84, 88
            Return Sensornumber = 0
          Case 45
            Return Sensornumber = 0
          Case Else
            Return False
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
        Return Nothing
      End Get
    End Property

    Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
      Get
        Return Nothing
      End Get
    End Property

    Public ReadOnly Property SensorCount() As Integer
      Get
        Return Me._ocData.SensorCount
      End Get
    End Property

    Public ReadOnly Property SensorNameArray() As String()
      Get
        Return CType(Me.ParamValueToObject, String())
      End Get
    End Property

  End Class
End Namespace
