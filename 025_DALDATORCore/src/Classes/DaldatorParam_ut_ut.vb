' Describes the "ut" device parameter, a whole-number value in degrees that is picked from a combo
' box and has a special OFF state. Reading goes through utData, which turns the device's hex
' answer into a number or "OFF". Writing turns "OFF" back into -99 before the base class uploads
' it. The display text treats any value below the minimum of the device's total temperature range
' as OFF.
Namespace Classes
Public Class DaldatorParam_ut_ut : Inherits DaldatorParam__commonUpLoad
    Sub New(ByVal device As DaldatorDevice)
        MyBase.New(device, New UPP.utData)
        ParamText = "ut/Kompension"
    End Sub

    Protected Overrides Function doLoadParam(e As ParamLoadData) As Structures.PortResponse
        Return MyBase.doLoadParam(e)
    End Function

    Private Sub DaldatorParam_ut_ut_ParamUploaded(sender As Object, e As EventArgs.ParamLoadEventArgs) Handles MyBase.ParamUploaded

    End Sub

    Public Overrides Function doUploadParam(e As ParamUploadData) As Structures.PortResponse
        ' The text OFF is replaced by -99 so the base upload receives a number; other values pass
        ' through unchanged.
        If e.Value = "OFF" Then e.Value = -99
        Return MyBase.doUploadParam(e)
    End Function

    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
        ' Val reads the leading number and the "0" format rounds it to a whole number, e.g. 12.6
        ' gives "13"; text without a leading number gives "0".
        Return Val(value).ToString("0")
    End Function
    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String

        If IsNothing(value) Then Return "not supported"
        If TypeOf value Is String AndAlso value = "OFF" Then Return "OFF"

        ' Without a supported total temperature range there is no minimum to compare with, so the
        ' value shows as not supported; e.g. with a minimum of -50, a value of -99 displays as
        ' OFF.
        If Me.DaldatorDevice.TemperatureTotalRange.ParamSupported Then
            Dim ivalue = CInt(value)
            If ivalue < Me.DaldatorDevice.TemperatureTotalRange.ParamValue.Min Then Return "OFF"
            Return CStr(GetValueMaskObject(value))
        Else
            Return "not supported"
        End If
    End Function

    Protected Overrides Function CreateParamMask() As Windows.Forms.Control
        Return CreateParamMask_ComboBox()
    End Function

    Public Overrides ReadOnly Property ParamSupported As Boolean
        Get
            ' Only the _IGR_IGA device with a sensor number above zero offers this parameter.
            Select Case DeviceID
                Case EDeviceID._IGR_IGA
                    Return Sensornumber > 0
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property ParamValueIsReadOnly As Boolean
        Get
            Return Me.DaldatorDevice.Statemachine.DeviceStateIsUpload
        End Get
    End Property

    Public Overrides ReadOnly Property ParamValueIsMeasurable As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property ParamUnit As String
        Get
            Return "°"
        End Get
    End Property

    Public ReadOnly Property uppData_ut As UPP.utData
        Get
            Return CType(Me.UppData, DALDATOR.Core.UPP.utData)
        End Get
    End Property
    Public Property TempRepeate As Integer
        Get
            Return ParamValueToObject
        End Get
        Set(value As Integer)
            ParamValueToObject = value
        End Set
    End Property
End Class
End Namespace
