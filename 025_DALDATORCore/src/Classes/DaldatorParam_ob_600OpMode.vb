' Holds the operating mode as a Param600OpMode value backed by obData. Load and upload pass
' through to the common upload base only for the Daldator device. The stored number is shown by
' its enum name. The parameter is offered only on channels whose Sensornumber is above zero.
Imports DALDATOR.Core.Enums

Namespace Classes

    Public Class DaldatorParam_ob_600OpMode : Inherits DaldatorParam__commonUpLoad


#Region "I DaldatorParam"


#End Region

#Region "Construction / destruction"


        Public Sub New(ByVal device As DaldatorDevice)
            MyBase.New(device, New UPP.obData())
            ParamText = "Mode"
        End Sub

#End Region

#Region "Mask"


#End Region

#Region "Worker"

        Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Structures.PortResponse

            ' Only the Daldator device is served. Any other DeviceID gets the not-supported
            ' response and the port is never used.
            Select Case DeviceID

                Case DaldatorDevice.ID


#Region "Load"


                    Return MyBase.doLoadParam(e)

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function
        ''' <summary>
        ''' Same device filter as loading; for the Daldator device, e goes to the base unchanged.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As Structures.PortResponse

            Select Case DeviceID

                Case DaldatorDevice.ID


#Region "Upload"

                    Return MyBase.doUploadParam(e)

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function


        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Val reads the leading number of the text and Math.Abs drops the sign, so "-1"
            ' becomes 1.
            Return Math.Abs(Val(value))
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' The Double is rounded to the enum's underlying integer; a number with no matching
            ' member prints as its digits, so an unknown mode shows as a plain number instead of
            ' failing.
            Dim _v = CType(GetValueMaskObject(value), Enums.Param600OpMode)
            Return _v.ToString
        End Function


        Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
            Return Me.CreateParamMask_ComboBox
        End Function

#End Region


#Region "I DaldatorParam"

        ''' <summary>
        ''' indicates that this param is supported by the daldatorDevice
        ''' </summary>
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    ' Offered only for channels numbered above zero; channel 0 returns False.
                    Case DaldatorDevice.ID : Return (Sensornumber > 0)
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

#End Region

#Region "Properties"

        ''' <summary>
        ''' get the related UppObject, type casted as UPP.obData
        ''' </summary>
        Public ReadOnly Property uppData_ob() As UPP.obData
            Get
                ' Returns UppData as obData by implicit conversion; the constructor always stores
                ' an obData.
                Return UppData
            End Get
        End Property

        Public Property OpMode() As Param600OpMode
            Get
                ' Converts the stored value to Param600OpMode on read and stores the enum on
                ' write.
                Return ParamValueToObject
            End Get
            Set(ByVal value As Param600OpMode)
                ParamValueToObject = value
            End Set
        End Property

#End Region

    End Class

End Namespace
