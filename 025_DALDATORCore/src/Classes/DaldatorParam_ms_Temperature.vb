' Provides the measured temperature as a read-only, measurable value. It is also the base for the
' internal and raw internal temperature parameters, which pass their own data block through the
' Friend constructor. Before reading its own data it loads the device's sub range and unit when
' they need loading and are supported, and after a successful load it hands the data's Answer to
' the load data. It reloads itself when the device's unit parameter uploads successfully on a port
' with the same display text, so the reading follows the unit. Its allowed range is the device's
' current sub range value.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_ms_Temperature
        Inherits DaldatorParam__commonUpLoad

        ''' <summary>
        ''' The divisor applies only to values that arrive as strings in GetValueDisplayText. The
        ''' value 10 turns "235" into 23.5, and subclasses may reset it, as the raw variant does to
        ''' 1.
        ''' </summary>
        Protected __factor As Single = 10

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New msData)
            Me.ParamText = "Temperature"
            Me.ParamImage = Global.DALDATOR.Core.My.Resources.temp_x16
        End Sub

        ''' <summary>
        ''' Lets subclasses supply a different data block. Unlike the public constructor it sets no
        ''' ParamText or ParamImage, so subclasses set those themselves.
        ''' </summary>
        Friend Sub New(ByVal device As DaldatorDevice, ByVal uppData As DALDATOR.Core.UPP.UppData)
            MyBase.New(device, uppData)
        End Sub

        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
            ' Reacts only to a successful upload of this device's own TemperatureUnit parameter,
            ' and only when this parameter is supported.
            If Not e.Param Is Me.DaldatorDevice.TemperatureUnit Then Exit Sub
            If Not e.Response.Result = PortRequestResult.SUCCESS Then Exit Sub
            If Not Me.ParamSupported Then Exit Sub
            ' Ports are compared by DisplayText, so the reload happens only when the unit
            ' parameter's device shows the same port text.
            If Not Me.Device.PORT.DisplayText = e.Param.Device.PORT.DisplayText Then Exit Sub
            ' Overwrites e.Response with this reload's result, so a failed reload replaces the
            ' unit upload's success in the event data.
            e.Response = Me.LoadParam
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Dim response As New PortResponse("", PortRequestResult.SUCCESS)
            If response.Result = PortRequestResult.SUCCESS Then
                ' Each dependency is loaded only when it is both LoadRequired and ParamSupported.
                ' A skipped step leaves the response at SUCCESS, so the next step still runs.
                If Me.DaldatorDevice.TemperatureSubRange.LoadRequired AndAlso Me.DaldatorDevice.TemperatureSubRange.ParamSupported Then
                    response = Me.DaldatorDevice.TemperatureSubRange.LoadParam
                End If
            End If
            If response.Result = PortRequestResult.SUCCESS Then
                If Me.DaldatorDevice.TemperatureUnit.LoadRequired AndAlso Me.DaldatorDevice.TemperatureUnit.ParamSupported Then
                    response = Me.DaldatorDevice.TemperatureUnit.LoadParam
                End If
            End If
            ' The own load, and then SetLoadedParam, run only after every earlier step succeeded;
            ' otherwise the first failure is returned unchanged.
            If response.Result = PortRequestResult.SUCCESS Then response = doLoadParam(e, False)
            If response.Result = PortRequestResult.SUCCESS Then e.SetLoadedParam(MyBase._uppData.Answer)
            Return response
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return CType(ThrowNotSupportedException(Nothing), PortResponse)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Single and Double pass through unchanged. Anything else, including strings and
            ' Nothing, becomes the Integer 0.
            If TypeOf value Is Single Then Return value
            If TypeOf value Is Double Then Return value
            Return 0
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim fValue As Single = 0
            Dim nDigits As Integer = ParamDigits
            Dim text As String
            ' Nothing shows "0" with no decimals, as does an unparsable string further down.
            If value Is Nothing Then
                text = CStr(0)
            Else
                ' Single values use ParamDigits, which is 1, so 23.46 is shown rounded to 23.5.
                If TypeOf value Is Single Then
                    fValue = CSng(value)
                ElseIf TypeOf value Is String Then
                    ' Strings are parsed with the current culture and then divided by __factor, so
                    ' "235" with factor 10 shows 23.5.
                    If Not Single.TryParse(CStr(value), fValue) Then
                        text = "0"
                        Return text
                    Else
                        fValue = fValue / __factor
                    End If
                ElseIf TypeOf value Is Double Then
                    fValue = CSng(value)
                    ' Double values are shown with no decimals, so 23.6 shows 24.
                    nDigits = 0
                End If
                ' Other types such as Integer arrive here with fValue still 0 and show 0.0.
                Select Case nDigits
                    Case 0
                        text = fValue.ToString("0")
                    Case 1
                        text = fValue.ToString("0.0")
                    Case 2
                        text = fValue.ToString("0.00")
                    Case Else
                        text = CStr(fValue)
                End Select
            End If
            Return text
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Label()
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case Me.DeviceID
                    ' On 84, 88 and 45 only sensors above 0 report temperature; other devices need
                    ' a positive DeviceID.
                    Case 84, 88
                        Return Me.Sensornumber > 0
                    Case 45
                        Return Me.Sensornumber > 0
                End Select
                Return Me.DeviceID > 0
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ParamDigits() As Integer
            Get
                ' Fixed at 1, which gives Single and string values their one-decimal format.
                Return 1
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                ' Returns Nothing when the device or unit parameter is missing, where the sub
                ' range returns an empty string.
                If Me.DaldatorDevice Is Nothing Then Return Nothing
                If Me.DaldatorDevice.TemperatureUnit Is Nothing Then Return Nothing
                Return Me.DaldatorDevice.TemperatureUnit.TemperatureUnit
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                ' The temperature's allowed range is the device's current sub range value, not its
                ' total range.
                If Me.DaldatorDevice Is Nothing Then Return Nothing
                If Me.DaldatorDevice.TemperatureSubRange Is Nothing Then Return Nothing
                Return Me.DaldatorDevice.TemperatureSubRange.TemperatureSubRangeF
            End Get
        End Property

        Public Overridable ReadOnly Property UppData_ms() As DALDATOR.Core.UPP.msData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.msData)
            End Get
        End Property

        Public Overridable ReadOnly Property Temperature() As Single
            Get
                ' Subclasses override this to return their own Tint or RawTint instead.
                Return CSng(Me.ParamValueToObject)
            End Get
        End Property

    End Class

End Namespace
