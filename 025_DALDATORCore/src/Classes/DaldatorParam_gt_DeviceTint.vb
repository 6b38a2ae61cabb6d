' Exposes the internal temperature as a read-only, measurable parameter over gtData, with values
' read back as Single through ParamValueToObject. Loading uses the inherited chain, which loads
' the sub range and unit first. On device 45, support also reads the hardware variant held by the
' device's hardware-state parameter. Measuring switches between a single measure and a per-channel
' measure depending on the channel count.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_gt_DeviceTint
        Inherits DaldatorParam_ms_Temperature

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New gtData)
            Me.ParamText = "Tint"
            Me.ParamImage = Global.DALDATOR.Core.My.Resources.temp_x16
        End Sub

        Public Overrides Property ParamText() As String
            Get
                ' For device 45 the text comes from Sensornumber and ignores the setter's value.
                ' Sensor 0 gives "Master internal temperature" and any other sensor gives "Sensor
                ' internal temperature".
                Select Case Me.DeviceID
                    Case 45
                        If Me.Sensornumber = 0 Then
                            Return String.Format("{0} internal temperature", "Master")
                        Else
                            Return String.Format("{0} internal temperature", "Sensor")
                        End If
                    Case Else
                        Return MyBase.ParamText
                End Select
            End Get
            Set(ByVal value As String)
                MyBase.ParamText = value
            End Set
        End Property

        Protected Overrides Sub OnDeviceParamUploaded(ByVal sender As Object, ByVal e As DALDATOR.Core.EventArgs.ParamLoadEventArgs)
            MyBase.OnDeviceParamUploaded(sender, e)
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return CType(ThrowNotSupportedException(Nothing), PortResponse)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return MyBase.GetValueMaskObject(value)
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' Other devices get Val rounded by CInt with halves to even, so "23.7" shows 24 and
            ' "22.5" shows 22. Device 45 keeps the base one-decimal format.
            Select Case Me.DeviceID
                Case 45
                    Return MyBase.GetValueDisplayText(value)
                Case Else
                    Return CStr(CInt(Val(value)))
            End Select
        End Function

        Public Overrides Sub Measure(ByVal e As ParamMeasureEventArgs)
            ' A single channel uses the inherited Measure. Any other channel count calls
            ' MeasureEach, passing 300 through unchanged.
            If e.ChannelCount = 1 Then
                MyBase.Measure(e)
            Else
                MyBase.MeasureEach(e, 300)
            End If
        End Sub

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case Me.DeviceID
                    Case 84, 88
                        Return Me.Sensornumber = 0
                    Case 45
                        ' The master (sensor 0) of device 45 is hidden when the hardware-state
                        ' data reports the USB variant. Sensors above 0, and a master of any other
                        ' variant, stay supported.
                        If (Me.Sensornumber = 0) AndAlso (Me.DaldatorDevice.DeviceHwSate.uppData_sc.HwVariant = scData.Hardware_Variant.USB) Then
                            Return False
                        End If
                        Return True
                    Case Else
                        Return Me.DeviceID > 0
                End Select
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                ' This reading is bounded to 0..100, unlike the raw variant's 0..65535.
                Return New RangeF(0, 100)
            End Get
        End Property

        Public Overrides ReadOnly Property UppData_ms() As msData
            Get
                ThrowNotSupportedException(Nothing)
                Return MyBase.UppData_ms
            End Get
        End Property

        Public Overrides ReadOnly Property Temperature() As Single
            Get
                Return Tint
            End Get
        End Property

        Public ReadOnly Property UppData_gt() As DALDATOR.Core.UPP.gtData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.gtData)
            End Get
        End Property

        Public ReadOnly Property Tint() As Single
            Get
                ' CSng keeps fractional readings, which device 45 then shows with one decimal
                ' through the base formatting.
                Return CSng(Me.ParamValueToObject)
            End Get
        End Property

    End Class

End Namespace
