' Presents the device serial number as a read-only integer shown in a label, on the common upload
' base with an snData buffer. Loading always goes through the base overload with False, and
' uploading is refused through ThrowNotSupportedException.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Imports System.Windows.Forms

Namespace Classes
    Public Class DaldatorParam_sn_DeviceSerialnumber
        Inherits DaldatorParam__commonUpLoad


#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.snData)
            ParamText = "Serial"
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return doLoadParam(e, False)
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return ThrowNotSupportedException(Nothing)
        End Function
#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"

        ''' <summary>
        ''' Val then CInt drops leading zeros and anything after the number: "000123" gives 123 and
        ''' "12AB" gives 12. CInt rounds halves to even, so "2.5" gives 2.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return CInt(Val(value))
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return GetValueMaskObject(value).ToString
        End Function
        Protected Overrides Function CreateParamMask() As Control
            Return CreateParamMask_Label()
        End Function
#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    ' For 45 this first Case matches, so the serial is supported whatever
                    ' Sensornumber holds. 84 and 88 need Sensornumber 0, and other IDs need a
                    ' positive DeviceID.
                    Case 45
                        Return True

                    Case 84, 88, 45
                        Return Sensornumber = 0

                    Case Else
                        Return DeviceID > 0

                End Select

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
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property ParamRangeF() As RangeF
            Get
                Return Const_EmptyRange
            End Get
        End Property

        Public ReadOnly Property UppData_sn() As UPP.snData
            Get
                Return UppData
            End Get
        End Property
        ''' <summary>
        ''' The getter applies CInt to the stored value, so stored text "123" reads as 123, Nothing
        ''' reads as 0, and non-numeric text raises InvalidCastException.
        ''' </summary>
        Public Property DeviceSerialNumber() As Integer
            Get
                Return CInt(ParamValueToObject)
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property


#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
