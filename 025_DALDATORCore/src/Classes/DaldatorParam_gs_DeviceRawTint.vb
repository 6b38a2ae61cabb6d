' Exposes the raw internal temperature reading as a read-only, measurable parameter. It reuses the
' temperature parameter's load chain, label mask and unit handling, but over gsData instead of
' msData. Loading goes through the inherited doLoadParam, which loads the sub range and the unit
' before this value. The value is read back through ParamValueToObject as an integer. Display text
' and support depend on DeviceID and Sensornumber, and device 45 gets its own naming and
' formatting.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_gs_DeviceRawTint
        Inherits DaldatorParam_ms_Temperature

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New gsData)
            Me.ParamText = "Tint/Raw"
            ' The Friend base constructor sets no text or image, so the text is set above. The
            ' base field initializer has already set __factor to 10, and resetting it to 1 shows
            ' string values unscaled: "235" displays as 235.0 rather than 23.5.
            MyBase.__factor = 1.0F
        End Sub

        Public Overrides Property ParamText() As String
            Get
                ' For device 45 the text comes from Sensornumber and ignores any value given to
                ' the setter. Sensor 0 gives "Master raw internal temperature" and any other
                ' sensor gives "Sensor raw internal temperature".
                Select Case Me.DeviceID
                    Case 45
                        If Me.Sensornumber = 0 Then
                            Return String.Format("{0} raw internal temperature", "Master")
                        Else
                            Return String.Format("{0} raw internal temperature", "Sensor")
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
            ' Device 45 keeps the base one-decimal formatting. Other devices get Val converted
            ' with CInt, which rounds halves to even, so "23.7" shows 24 and "22.5" shows 22.
            Select Case Me.DeviceID
                Case 45
                    Return MyBase.GetValueDisplayText(value)
                Case Else
                    Return CStr(CInt(Val(value)))
            End Select
        End Function

        Public Overrides Sub Measure(ByVal e As ParamMeasureEventArgs)
            MyBase.Measure(e)
        End Sub

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' The base temperature requires a sensor above 0, but this parameter differs. It
                ' is offered on 84 and 88 only for sensor 0, on 45 for every sensor, and elsewhere
                ' for any positive DeviceID.
                Select Case Me.DeviceID
                    Case 84, 88
                        Return Me.Sensornumber = 0
                    Case 45
                        Return True
                    Case Else
                        Return Me.DeviceID > 0
                End Select
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                Return New RangeF(0, 65535)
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
                ' Widens the integer from RawTint to Single, so Temperature here carries no
                ' scaling.
                Return RawTint
            End Get
        End Property

        Public ReadOnly Property UppData_gs() As DALDATOR.Core.UPP.gsData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.gsData)
            End Get
        End Property

        Public ReadOnly Property RawTint() As Integer
            Get
                ' CInt rounds a fractional stored value with halves to even.
                Return CInt(Me.ParamValueToObject)
            End Get
        End Property

    End Class

End Namespace
