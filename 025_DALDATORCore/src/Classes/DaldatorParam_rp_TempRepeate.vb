' Handles one device parameter, the repeat setting, through the common upload base class, which
' receives an rpData object at construction. Loading and uploading go unchanged to the base class.
' Values are shown and chosen in a combo box as rounded whole numbers. The parameter counts as
' supported only on device 45 when the sensor number is 0.
Option Explicit On
Option Strict On

Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.UPP
Imports DALDATOR.Core.EventArgs

Namespace Classes

    ''' <summary>
    ''' Repeat setting chosen in a combo box. It exists only on the device 45 master.
    ''' </summary>
    Public Class DaldatorParam_rp_TempRepeate
        Inherits DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As DaldatorDevice)
            ' The rpData created here is what uppData_rp later casts UppData back to.
            MyBase.New(device, New rpData)
            Me.ParamText = "TEMP/REPEATE"
        End Sub

        ''' <summary>
        ''' Forwards unchanged, so loading works exactly as in the base class.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As PortResponse
            Return MyBase.doLoadParam(e)
        End Function

        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As PortResponse
            Return MyBase.doUploadParam(e)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' The value is shown as a whole number: "3.6" shows "4" and non-numeric text shows
            ' "0".
            Return Val(value).ToString("0")
        End Function

        ''' <summary>
        ''' Display text uses the same rounding as the mask value, so "2.4" displays "2" and matches
        ''' the combo box entry.
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(GetValueMaskObject(value))
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return CreateParamMask_ComboBox()
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                ' This is unsupported for every device except the device 45 master.
                Select Case Me.DeviceID
                    Case 45
                        ' On device 45 only sensor number 0 passes, so sensor 1 gives False.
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

        Public ReadOnly Property uppData_rp() As DALDATOR.Core.UPP.rpData
            Get
                ' Expects UppData to hold an rpData, as the constructor supplies; CType throws
                ' InvalidCastException for any other type.
                Return CType(Me.UppData, DALDATOR.Core.UPP.rpData)
            End Get
        End Property

        Public Property TempRepeate() As Integer
            Get
                ' A stored Nothing reads as 0, and a numeric string such as "3" converts.
                Return CInt(Me.ParamValueToObject)
            End Get
            Set(value As Integer)
                ' The Integer is stored as an Object, and the getter converts it back with CInt.
                Me.ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
