' Models the device's interface selection as an enum-valued parameter on the common upload base
' with an inData buffer. Only DeviceID 45 reaches the base load and upload; every other ID gets
' Const_PortResponse_notSupported and no request is sent. Support also requires the hardware
' state's bRS flag and Sensornumber 0.
Option Explicit On
Option Infer Off

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.Constantes

Imports System.Windows.Forms

Namespace Classes
    Public Class DaldatorParam_in_DeviceInterface
        Inherits DaldatorParam__commonUpLoad


#Region "constructor/destructor"

        Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.inData)
            ParamText = "Interface"
        End Sub

#End Region 'constructor/destructor

#Region "override ParamLoader/ParamSaver"
        ''' <summary>
        ''' Load and upload share the same gate, so an ID other than 45 gets the not-supported
        ''' response even when ParamSupported is not consulted first.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Select Case DeviceID
                Case 45
                    Return MyBase.doLoadParam(e)
            End Select
            Return Const_PortResponse_notSupported
        End Function
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Select Case DeviceID
                Case 45
                    Return MyBase.doUploadParam(e)
            End Select
            Return Const_PortResponse_notSupported
        End Function
#End Region 'override ParamLoader/ParamSaver

#Region "override Method CreateMask/GetType"

        ''' <summary>
        ''' Returns the Double from Val, so "2" becomes 2.0. GetValueDisplayText then casts it to
        ''' ParamDeviceInterface and shows the member name, or the number if no member has that
        ''' value.
        ''' </summary>
        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return Val(value)
        End Function
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim v As ParamDeviceInterface = CType(GetValueMaskObject(value), ParamDeviceInterface)
            Return v.ToString
        End Function

        Protected Overrides Function CreateParamMask() As Control
            Return Me.CreateParamMask_ComboBox()
        End Function
#End Region 'override Method CreateMask/GetType

#Region "class Specific (Properties/Methods/Events)"
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' Only 45 can be supported, and only when the bRS flag is set and Sensornumber is
                ' 0; all other IDs, positive ones included, return False.
                Select Case DeviceID
                    Case 45
                        If DeviceID = 45 Then
                            If Not Me.DaldatorDevice.DeviceHwSate.uppData_sc.bRS Then Return False
                        End If
                        Return Sensornumber = 0
                End Select
                Return False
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

        Public ReadOnly Property UppData_in() As UPP.inData
            Get
                Return UppData
            End Get
        End Property
        Public Property [Interface]() As ParamDeviceInterface
            Get
                Return CType(ParamValueToObject, ParamDeviceInterface)
            End Get
            Set(ByVal value As ParamDeviceInterface)
                ParamValueToObject = value
            End Set
        End Property

#End Region 'class Specific (Properties/Methods/Events)

    End Class
End Namespace
