' Holds the editable temperature sub range as a RangeF over meData, together with a private m1Data
' block used for uploads on devices other than 45. Loading runs in a fixed order: the total range,
' then the unit, then this parameter, and then the loaded meData's sLength is copied into the
' m1Data. Uploads reject spans below 50 before the base upload is called. The allowed range comes
' from the total range's UppData_mb, and the temperature parameter in turn uses this value as its
' ParamRangeF.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_me_m1_TempSubRange
        Inherits DaldatorParam__commonUpLoad

        ''' <summary>
        ''' Lives as long as this object and is exposed as UppData_m1. doLoadParam fills its
        ''' sLength, and doUploadParam passes it to the base for non-45 devices.
        ''' </summary>
        Private _m1Data As New m1Data
        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New meData)
            Me.ParamText = "Sub Range"
            Me.ParamImage = Global.DALDATOR.Core.My.Resources.subrange_x16
        End Sub

        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
            If Not e.Param Is Me.DaldatorDevice.TemperatureUnit Then Exit Sub
            If Not e.Response.Result = PortRequestResult.SUCCESS Then Exit Sub
            If Not Me.ParamSupported Then Exit Sub
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            ' Starts as SUCCESS so the first step runs. Each later step runs only while the
            ' response is still SUCCESS, so the first failing load is the one returned.
            Dim response As New PortResponse("", PortRequestResult.SUCCESS)
            If response.Result = PortRequestResult.SUCCESS Then
                ' The total range and unit are loaded only when LoadRequired; unlike the
                ' temperature parameter, ParamSupported is not checked.
                If Me.DaldatorDevice.TemperatureTotalRange.LoadRequired Then
                    response = Me.DaldatorDevice.TemperatureTotalRange.LoadParam
                End If
            End If
            If response.Result = PortRequestResult.SUCCESS Then
                If Me.DaldatorDevice.TemperatureUnit.LoadRequired Then
                    response = Me.DaldatorDevice.TemperatureUnit.LoadParam
                End If
            End If
            If response.Result = PortRequestResult.SUCCESS Then
                response = doLoadParam(e, False)
                If response.Result = PortRequestResult.SUCCESS Then
                    ' Runs only after a successful own load, so a failed load leaves the m1Data's
                    ' previous sLength in place.
                    UppData_m1.sLength = UppData_me.sLength
                End If
            End If
            Return response
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            ' CType fails with an InvalidCastException if e.Value holds another type.
            Dim value As RangeF = CType(e.Value, RangeF)
            Dim response As PortResponse
            ' A span whose Diff is below 50, such as 49, fails with "Minimum 50!" and never
            ' reaches the base upload. A Diff of exactly 50 passes.
            If value.Diff < 50 Then
                response = New PortResponse("Minimum 50!", PortRequestResult.FAILED)
                Return response
            End If
            ' Device 45 uploads the meData through the base. Every other device passes the m1Data,
            ' whose sLength comes from the last successful load.
            Select Case Me.DeviceID
                Case 45
                    Return MyBase.doUploadParam(e)
                Case Else
                    Return MyBase.doUploadParam(e, _m1Data)
            End Select
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            ' Passes True where the read-only total range passes False.
            Return CreateParamMask_InputTextBoxRange(0, True)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            If Not TypeOf value Is RangeF Then value = Nothing
            Return CType(value, RangeF)
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' Double values skip range formatting and are shown with their own ToString.
            If TypeOf value Is Double Then Return value.ToString
            Dim valueT As RangeF = CType(GetValueMaskObject(value), RangeF)
            Return String.Format("{0}..{1}", valueT.Min, valueT.Max)
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' PI controllers never get a sub range, whatever their ID or sensor.
                If Me.Device.ToDaldatorDevice.IsPIController Then Return False
                Select Case Me.DeviceID
                    ' On 84, 88 and 45 only sensors above 0 have a sub range; other devices need a
                    ' positive DeviceID.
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
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                If Me.DaldatorDevice Is Nothing Then Return ""
                If Me.DaldatorDevice.TemperatureUnit Is Nothing Then Return ""
                Return Me.DaldatorDevice.TemperatureUnit.TemperatureUnit
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                ' Returns Nothing if the device, the total range or its mb data is missing.
                ' Otherwise the sub range is bounded by the total range's RangeF.
                If Me.DaldatorDevice Is Nothing Then Return Nothing
                If Me.DaldatorDevice.TemperatureTotalRange Is Nothing Then Return Nothing
                If Me.DaldatorDevice.TemperatureTotalRange.UppData_mb Is Nothing Then Return Nothing
                Return Me.DaldatorDevice.TemperatureTotalRange.UppData_mb.RangeF
            End Get
        End Property

        Public ReadOnly Property UppData_me() As DALDATOR.Core.UPP.meData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.meData)
            End Get
        End Property

        Public ReadOnly Property UppData_m1() As DALDATOR.Core.UPP.m1Data
            Get
                Return _m1Data
            End Get
        End Property

        Public Property TemperatureSubRangeF() As RangeF
            Get
                Return CType(Me.ParamValueToObject, RangeF)
            End Get
            Set(ByVal value As RangeF)
                Me.ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
