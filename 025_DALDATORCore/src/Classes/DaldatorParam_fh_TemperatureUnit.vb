' Holds the device's temperature unit as a text code, shown as °C or °F in a combo box. It drives
' each request itself through a private fhData buffer, which is set as UppData before every load
' or upload. A load counts only if the answer parses. An upload stores the sent code as the loaded
' value and then reloads the total and sub temperature ranges when those are supported.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enumeration_Extensions
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Imports System.Windows.Forms

Namespace Classes
    Public Class DaldatorParam_fh_TemperatureUnit
        Inherits UPP.DaldatorParam

        Private _fhData As New UPP.fhData
        Private _isParamValueReadOnly As Boolean = True
        Private _rangeF As RangeF

#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device)
            ParamText = "Unit"
            ParamImage = Global.DALDATOR.Core.My.Resources.unit_x16
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            _fhData.CMD_pre = ""
            _fhData.CMD_post = ""
            Me.UppData = _fhData
            Dim response As PortResponse = e.LoadParam
            ' Both conditions are needed: a SUCCESS whose answer fhData cannot parse still ends in
            ' SetParamNotLoaded, and the response is returned unchanged either way. The raw answer
            ' string, not a parsed field, is stored as the value.
            If response.Result = PortRequestResult.SUCCESS AndAlso _fhData.TryParse(response.Answer) Then
                e.SetLoadedParam(response.Answer)
            Else
                e.SetParamNotLoaded()
            End If
            Return response
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse

            'cmd aufbereiten --> ToSend()
            _fhData.CMD_add = _fhData.ToSend(e.Value)
            _fhData.CMD_pre = ""
            _fhData.CMD_post = ""

            ' The encoded value from ToSend sits in CMD_add, with the prefix and suffix cleared,
            ' before Device.UploadParam is handed this parameter.
            Me.UppData = _fhData
            Dim response As PortResponse = Me.Device.UploadParam(Me)
            If response.Result = PortRequestResult.SUCCESS Then
                ' On success the encoded code that was sent, not a fresh read from the device,
                ' becomes the loaded value.
                e.SetLoadedParam(_fhData.CMD_add)
                ' nachdem sich die EInheit geändert hat, müssen auch die weiteren Parameter geladen werden!!!
                If Me.DaldatorDevice.TemperatureTotalRange.ParamSupported Then
                    Dim rangeResponse As PortResponse = Me.DaldatorDevice.TemperatureTotalRange.LoadParam
                    If rangeResponse.Result = PortRequestResult.SUCCESS Then 'OK
                    End If
                End If

                If Me.DaldatorDevice.TemperatureSubRange.ParamSupported Then
                    Dim rangeResponse As PortResponse = Me.DaldatorDevice.TemperatureSubRange.LoadParam
                    If rangeResponse.Result = PortRequestResult.SUCCESS Then 'OK
                    End If
                End If

            End If
            ' Runs on every path, so a failed upload reaches this check before returning; range
            ' reload results do not change the upload response.
            CheckParamUploadFailedException(response)
            Return response
        End Function

#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"

        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_ComboBox()
        End Function

        ''' <summary>
        ''' Val maps the raw code: "0" gives "°C", "1" gives "°F", and any other number, such as 2,
        ''' gives an empty string. Non-numeric text becomes 0 and so shows "°C".
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Dim v As Double = Val(value)
            If v = 0 Then Return "°C"
            If v = 1 Then Return "°F"
            Return ""
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(GetValueMaskObject(value))
        End Function
#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' For 45 the unit is supported for every sensor; other IDs need a positive
                ' DeviceID.
                Select Case DeviceID
                    Case 45
                        Return True
                    Case Else
                        Return DeviceID > 0
                End Select
            End Get
        End Property
        ''' <summary>
        ''' The backing field starts True and nothing in this class assigns it, so the parameter
        ''' reports itself as read-only.
        ''' </summary>
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return _isParamValueReadOnly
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
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return _rangeF
            End Get
        End Property
        Public ReadOnly Property TemperatureUnit() As String
            Get
                Return CStr(ParamValueToObject)
            End Get
        End Property

#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
