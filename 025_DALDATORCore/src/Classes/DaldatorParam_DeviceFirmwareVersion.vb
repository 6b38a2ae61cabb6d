' Loads the firmware version as a read-only parameter. For listed device IDs the shared _vsData
' object is set as the request data (UppData) and sent through e.LoadParam; ID 45 wraps it with
' the sensor number first; all other IDs get a fixed successful answer without a port request.
' Either answer is parsed back into _vsData, and a good parse stores its FirmwareVersion as the
' parameter value. The vs property reads a number from the same raw answer for other parameters to
' use. Uploading is refused.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP

Namespace Classes
  Public Class DaldatorParam_DeviceFirmwareVersion
    Inherits DaldatorParam

    ''' <summary>
    ''' Serves as both the outgoing request data and the parse target, so after a load it holds the
    ''' last answer that vs reads.
    ''' </summary>
    Private _vsData As New vsData
    ''' <summary>
    ''' Fallback so callers that cast the mask object to Version never get a non-Version value.
    ''' </summary>
    Private _emptyVersion As New Version
    Public Sub New(ByVal device As DaldatorDevice)
      MyBase.New(device)
      Me.ParamText = "FW"
    End Sub

    Protected Overrides Function doLoadParam(e As ParamLoadData) As Structures.PortResponse
      Dim PortResponse As New PortResponse

      Select Case DeviceID
        ' Val("06") evaluates to 6, so this case matches device 6 alongside the numeric IDs.
        Case Val("06"), 25, 28, 26, 27, "63", 65, "80", 81, 82, 83, 90, 84, 88
          UppData = Me._vsData
          PortResponse = e.LoadParam
        Case 45
          UppData = Initialize_pre_post(Me._vsData, e.Sensornumber)
          PortResponse = e.LoadParam
        Case Else
          ' Unlisted devices are not queried; this fixed answer still goes through the same
          ' TryParse path below.
          PortResponse = New PortResponse("00.00.00 00.00", Enums.PortRequestResult.SUCCESS)
      End Select

      ' OrElse short-circuits, so TryParse runs only on a successful response; a failed port
      ' result and an unparsable answer both mark the parameter as not loaded.
      If PortResponse.Result <> Enums.PortRequestResult.SUCCESS OrElse Not Me._vsData.TryParse(PortResponse.Answer) Then
        e.SetParamNotLoaded()
      Else
        e.SetLoadedParam(Me._vsData.FirmwareVersion)
      End If

      Return PortResponse
    End Function

    Public Overrides Function doUploadParam(e As ParamUploadData) As Structures.PortResponse
      Return ThrowNotSupportedException(Nothing)
    End Function

    Protected Overrides Function GetValueMaskObject(value As Object) As Object
      If TypeOf value Is Version Then Return value
      Return _emptyVersion
    End Function

    Protected Overrides Function GetValueDisplayText(value As Object) As String
      ' Until a load has happened, a placeholder is shown instead of a version.
      If LoadRequired Then Return String.Format("<LoadRequired>")

      Dim version = CType(GetValueMaskObject(value), Version)

      If True OrElse UppData.Answer.Contains("p") Then Return UppData.Answer
      Return String.Format("{0}.{1} {2}", version.Major.ToString("00"), version.Minor.ToString("00"), Me._vsData.ReleaseDate.ToLongDateString)
    End Function

    Public Overrides ReadOnly Property ParamSupported() As Boolean
      Get
        Return DeviceID > 0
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

    Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
      Get
        Return Nothing
      End Get
    End Property

    Public ReadOnly Property vs() As Single
      Get
        Dim value = 0.0F
        If Me._vsData IsNot Nothing Then
          If Not Me._vsData.Answer Is Nothing Then
            ' Mid is 1-based and takes five characters from position 10; for the answer "00.00.00
            ' 00.00" that is "00.00", giving 0.
            Dim s = Mid(Me._vsData.Answer, 10, 5)
            ' Single.TryParse uses the current culture, so the dot is swapped for its decimal
            ' separator; without this "12.34" would not parse as 12.34 where the separator is a
            ' comma.
            s = s.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            If Single.TryParse(s, value) Then
            End If
          End If
        End If
        ' Stays 0 when there is no answer or the slice does not parse.
        Return value
      End Get
    End Property

    Public ReadOnly Property FirmwareVersion() As Version
      Get
        Return CType(Me.ParamValueToObject, Version)
      End Get
    End Property
  End Class
End Namespace
