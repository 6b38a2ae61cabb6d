' Holds the output priority setting backed by apData. Load and upload always go straight to the
' common upload base, with no device check of their own. Only ParamSupported limits the parameter
' to the Daldator device with Sensornumber 0. The value is shown as its unsigned number.
Namespace UPP

    Public Class DaldatorParam_ap_IOUT : Inherits Classes.DaldatorParam__commonUpLoad

        Public Sub New(ByVal device As Classes.DaldatorDevice)
            MyBase.New(device, New UPP.apData)
            ParamText = "OUT /PRIO"
        End Sub

        ''' <summary>
        ''' Unlike the sibling parameters there is no DeviceID filter here, so any device reaches
        ''' the base load.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse
            Return MyBase.doLoadParam(e)
        End Function
        Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As Structures.PortResponse
            Return MyBase.doUploadParam(e)
        End Function

        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return Math.Abs(Val(value))
        End Function
        ''' <summary>
        ''' Shows the masked number as text, so "-2" displays as "2".
        ''' </summary>
        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Return CStr(GetValueMaskObject(value))
        End Function

        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return Me.CreateParamMask_ComboBox
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DaldatorDevice.ID : Return (Sensornumber = 0)
                    Case Else : Return False
                End Select
            End Get
        End Property
        Public Overrides ReadOnly Property ParamValueIsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' indicates whether the $Value has to be measured
        ''' </summary>
        Public Overrides ReadOnly Property ParamValueIsMeasurable() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' returns the dimension of $Value
        ''' </summary>
        Public Overrides ReadOnly Property ParamUnit() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property UppData_as() As UPP.apData
            Get
                ' CType throws InvalidCastException if UppData is not an apData; the constructor
                ' always stores one.
                Return CType(UppData, UPP.apData)
            End Get
        End Property

        Public Property IOUT_Option() As Integer
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As Integer)
                ParamValueToObject = value
            End Set
        End Property

    End Class

End Namespace
