' Presents a writable choice setting over ofData, mapping the stored values 0 to 3 to fixed text
' labels shown in a combo box. Loading and uploading go straight to the common base. The setting
' is offered only on sensor 0 of device 45. TempRepeate exposes the stored value as an integer for
' code that reads or writes it directly.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_of_OnFaulty
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New ofData)
            Me.ParamText = "TEMP/On Faulty"
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Val reads the value as a number, so "2" maps to "TEMP = OVER". Anything outside 0 to
            ' 3, including a fraction such as 1.5, falls through to "??".
            Select Case Val(value)
                Case 0
                    Return "FREEZE TEMP"
                Case 1
                    Return "TEMP = LOW"
                Case 2
                    Return "TEMP = OVER"
                Case 3
                    Return "NO TEMP"
            End Select
            Return "??"
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' Display text reuses the mask mapping, so both give the same label for a given value.
            Return CStr(GetValueMaskObject(value))
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_ComboBox()
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' Supported only on device 45 for sensor 0; every other device or sensor hides it.
                Select Case Me.DeviceID
                    Case 45
                        Return Me.Sensornumber = 0
                    Case Else
                        Return False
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

        Public ReadOnly Property uppData_of() As DALDATOR.Core.UPP.ofData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.ofData)
            End Get
        End Property

        Public Property TempRepeate() As Integer
            Get
                ' CInt rounds a fractional stored value with halves to even.
                Return CInt(Me.ParamValueToObject)
            End Get
            Set(value As Integer)
                Me.ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
