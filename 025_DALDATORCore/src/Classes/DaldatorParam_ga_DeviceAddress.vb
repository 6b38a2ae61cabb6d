' Represents the device's bus address as editable text padded to two digits, on the common upload
' base with a gaData buffer. Load and upload go straight to the base. A ParamUploaded handler
' copies the address into the device object after a successful upload.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.INTERFACEs

Namespace Classes
    Public Class DaldatorParam_ga_DeviceAddress
        Inherits DaldatorParam__commonUpLoad

#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.gaData)
            ParamText = "Address"
        End Sub

#End Region 'constructor/destructor

#Region "Eventhandler (_prmCollection/DaldatorParam...)"

        ''' <summary>
        ''' Runs after each upload. Only on SUCCESS is the device's DeviceAddress replaced with
        ''' UppData.CMD_add; after a failed upload it stays as before.
        ''' </summary>
        Private Sub DaldatorParam_ga_DeviceAddress_ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles Me.ParamUploaded
            If e.Response.Result <> PortRequestResult.SUCCESS Then
            Else
                Me.Device.ToDaldatorDevice.DeviceAddress = UppData.CMD_add
            End If
        End Sub

#End Region 'Eventhandler (_prmCollection/DaldatorParam...)

#Region "override ParamLoader/ParamSaver"
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function

#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"

        ''' <summary>
        ''' Val then the "00" format pads to two digits and rounds fractions: "5" gives "05", "12"
        ''' stays "12", "123" stays "123", and non-numeric text gives "00".
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return Val(value).ToString("00")
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_ComboBox()
        End Function

#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    ' For 45, 84 and 88 the address applies only when Sensornumber is 0; every
                    ' other ID needs a positive DeviceID.
                    Case 45, 84, 88
                        Return Sensornumber = 0

                    Case Else
                        Return DeviceID > 0

                End Select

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
                Return ""
            End Get
        End Property

        Public ReadOnly Property uppData_ga() As UPP.gaData
            Get
                Return UppData
            End Get
        End Property
        ''' <summary>
        ''' The value held by this parameter as text; the ip parameter puts it in front of its
        ''' restart and check requests.
        ''' </summary>
        Public Property DeviceAddress() As String
            Get
                Return CStr(ParamValueToObject)
            End Get
            Set(ByVal value As String)
                ParamValueToObject = value
            End Set
        End Property
#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
