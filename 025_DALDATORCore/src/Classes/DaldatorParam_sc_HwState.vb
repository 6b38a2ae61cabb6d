' Holds the device's hardware state as a read-only, non-measurable text value over scData, shown
' in a label. It is loaded and uploaded through the common base unchanged. It is offered only on
' sensor 0 of device 45. The internal temperature parameter reads its uppData_sc to hide the
' master's temperature on the USB hardware variant.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_sc_HwState
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New scData)
            Me.ParamText = "HwState"
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Mask and display both pass the value through CStr, so the state appears as plain
            ' text with no mapping.
            Return CStr(value)
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(value)
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Label()
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' Only sensor 0 of device 45, the same master case the internal temperature
                ' parameter checks against the USB variant.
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
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Overridden to False here; the other parameters shown leave this to the base.
        ''' </summary>
        Public Overrides ReadOnly Property ParamRangeMustBeLoaded() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property uppData_sc() As DALDATOR.Core.UPP.scData
            Get
                ' Casts the data block given to the constructor; the internal temperature
                ' parameter reads HwVariant from it.
                Return CType(Me.UppData, DALDATOR.Core.UPP.scData)
            End Get
        End Property

    End Class

End Namespace
