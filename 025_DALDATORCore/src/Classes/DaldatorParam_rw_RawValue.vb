' Shows a sensor's raw reading as a read-only, measurable integer over rwData. It is loaded by the
' plain doLoadParam(e, False) overload, with no other parameter loaded first. Both mask and
' display convert values with Val and CInt, and upload is delegated to ThrowNotSupportedException.
' Only sensors above 0 on device 45 offer it.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    Public Class DaldatorParam_rw_RawValue
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New rwData)
            Me.ParamText = "Raw Value"
        End Sub

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return doLoadParam(e, False)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return CType(ThrowNotSupportedException(Nothing), PortResponse)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Val reads the value's leading number and CInt rounds it with halves to even, so
            ' "123.6" becomes 124 and "abc" becomes 0.
            Return CInt(Val(value))
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(GetValueMaskObject(value))
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_Label()
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' Offered only on sensors above 0 of device 45; the master and all other devices
                ' are excluded.
                Select Case Me.DeviceID
                    Case 45
                        Return Me.Sensornumber > 0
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
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ParamRangeF() As Structures.RangeF
            Get
                ' This range is far wider than the raw internal temperature's 0..65535.
                Return New RangeF(0, 10000000)
            End Get
        End Property

        Public ReadOnly Property UppData_rw() As DALDATOR.Core.UPP.rwData
            Get
                Return CType(Me.UppData, DALDATOR.Core.UPP.rwData)
            End Get
        End Property

        Public ReadOnly Property RawValue() As Integer
            Get
                ' CInt of the stored value, matching the integer type the mask produces.
                Return CInt(Me.ParamValueToObject)
            End Get
        End Property

    End Class

End Namespace
