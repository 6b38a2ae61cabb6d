' Holds the response time as an index into a table of time labels, backed by t90Data. Load and
' upload go straight to the common upload base with no device check. ParamSupported alone
' restricts the parameter to the Daldator device and to channels whose Sensornumber is above zero.
Namespace UPP

    Public Class DaldatorParam_t90 : Inherits Classes.DaldatorParam__commonUpLoad


#Region "Construction / destruction"


        Public Sub New(ByVal device As Classes.DaldatorDevice)
            MyBase.New(device, New UPP.t90Data())
            ParamText = "Response time"
        End Sub

        ''' <summary>
        ''' Display labels indexed by the stored value: 0 is "Off" and 3 is "2s".
        ''' </summary>
        Dim _t90_langeZeiten_array As String() = {"Off", "500ms", "1s", "2s", "5s", "10s", "30s"}
        Dim _t90_kurzeZeiten_array As String() = {"Off", "10ms", "50ms", "250ms", "1s", "3s", "10s"}
#End Region


#Region "Worker"

        ''' <summary>
        ''' No DeviceID filter here; any device reaches the base.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse
            Return MyBase.doLoadParam(e)
        End Function
        Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As Structures.PortResponse

            Return MyBase.doUploadParam(e)

        End Function


        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' The sign is dropped and CInt rounds, so "-2.6" becomes 3.
            Return CInt(Math.Abs(Val(value)))
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim _v = CInt(GetValueMaskObject(value))
            ' Only indexes 0 to 6 have labels; 7 or more shows an empty string.
            If (_v >= 0) AndAlso (_v < _t90_langeZeiten_array.Length) Then
                Return _t90_langeZeiten_array(_v)
            End If
            Return ""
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

        Public ReadOnly Property UppData_t90() As UPP.t90Data
            Get
                ' CType throws if UppData is not a t90Data; the constructor always stores one.
                Return CType(UppData, UPP.t90Data)
            End Get
        End Property

        ''' <summary>
        ''' Exposes the stored value converted to String on read.
        ''' </summary>
        Public Property t90() As String
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As String)
                ParamValueToObject = value
            End Set
        End Property

#End Region

    End Class

End Namespace
