' Exposes the device baud rate as an editable parameter on the common upload base with a brData
' buffer, edited through a combo box. Raw values map to the Baudrate enum either as indices into
' ComPort.BaudrateArray or by a direct cast. After a successful upload the new rate is copied onto
' the device object. On a TCP port the editor is disabled, and the image and tooltip switch to a
' lock icon and a TCP/IP note.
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
    Public Class DaldatorParam_br_DeviceBaudrate
        Inherits DaldatorParam__commonUpLoad

        ''' <summary>
        ''' Lock icon that ParamImage returns while the mask is disabled; Dispose releases it
        ''' through BitmapEx after the base is disposed.
        ''' </summary>
        Private _image_locked As Bitmap = Global.DALDATOR.Core.My.Resources.locked_x16

#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.brData)
            ParamText = "Baudrate"
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            BitmapEx.Delete(_image_locked)
        End Sub

#End Region 'constructor/destructor

#Region "Eventhandler (_prmCollection/DaldatorParam...)"

        Private Sub DaldatorParam_br_DeviceBaudrate_ParamUploaded(ByVal sender As Object, ByVal e As ParamLoadEventArgs) Handles Me.ParamUploaded
            If e.Response.Result <> PortRequestResult.SUCCESS Then
            Else
            End If
        End Sub

#End Region 'Eventhandler (_prmCollection/DaldatorParam...)

#Region "override ParamLoader/ParamSaver"
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        ''' <summary>
        ''' The device object's baud rate changes only when the base upload returns SUCCESS. On
        ''' failure it keeps its old rate and the failed response is passed back.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Dim response As PortResponse = MyBase.doUploadParam(e)
            If response.Result = PortRequestResult.SUCCESS Then
                Me.Device.ToDaldatorDevice.DeviceBaudrate = CInt(Me.DeviceBaudrate)
            End If
            Return response
        End Function

#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"
        ''' <summary>
        ''' A value below the array length is treated as an index, so 0 picks the first entry of
        ''' BaudrateArray. A value at or above the length is cast to Baudrate unchanged. Text goes
        ''' through Val, so "3" and 3 give the same result.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Dim v As Integer = CInt(Val(value))
            Dim b As Baudrate
            If v < ComPort.BaudrateArray.Length Then
                b = CType(ComPort.BaudrateArray(v), Baudrate)
            Else
                b = CType(v, Baudrate)
            End If
            Return b
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Select Case value
                ' Raw value 7 is shown as "Not supported" before any mapping is tried; every other
                ' value shows the name of the mapped enum.
                Case 7
                    Return "Not supported"
                Case Else
                    Return GetValueMaskObject(value).ToString
            End Select
        End Function

        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_ComboBox()
        End Function
#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    ' For 45 the rate is supported only when the hardware state's bRS flag is set
                    ' and Sensornumber is 0. 84 and 88 only need Sensornumber 0, and other IDs
                    ' only need a positive DeviceID.
                    Case 45, 84, 88
                        If DeviceID = 45 Then
                            If Not Me.DaldatorDevice.DeviceHwSate.uppData_sc.bRS Then Return False
                        End If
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
        ''' <summary>
        ''' When a port is present, the mask is enabled exactly when the port is not TCP, whatever
        ''' the base says. Without a device or port, the base value decides.
        ''' </summary>
        Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
            Get
                If Device IsNot Nothing Then
                    If Device.PORT IsNot Nothing Then Return Not (Device.PORT.IsTCP)
                End If
                Return MyBase.ParamMaskEnabled
            End Get
        End Property
        ''' <summary>
        ''' ParamImage and ToolTipText both depend on ParamMaskEnabled, so a TCP port shows the lock
        ''' icon and the TCP/IP note without overwriting the stored image or text.
        ''' </summary>
        Public Overrides Property ParamImage() As System.Drawing.Bitmap
            Get
                If ParamMaskEnabled = False Then Return _image_locked
                Return MyBase.ParamImage
            End Get
            Set(ByVal value As System.Drawing.Bitmap)
                MyBase.ParamImage = value
            End Set
        End Property
        Public Overrides Property ToolTipText() As String
            Get
                If ParamMaskEnabled = False Then Return "Not supported by TCP/IP"
                Return MyBase.ToolTipText
            End Get
            Set(ByVal value As String)
                MyBase.ToolTipText = value
            End Set
        End Property

        Public ReadOnly Property uppData_br() As UPP.brData
            Get
                Return UppData
            End Get
        End Property
        Public Property DeviceBaudrate() As Enums.Baudrate
            Get
                Return CType(ParamValueToObject, Baudrate)
            End Get
            Set(ByVal value As Enums.Baudrate)
                ParamValueToObject = value
            End Set
        End Property
#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
