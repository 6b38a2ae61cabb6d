' Holds the clear time as an index into a nine-entry label table, backed by tclData. Load and
' upload go straight to the common upload base with no device check. ParamSupported restricts the
' parameter to the Daldator device and to channels whose Sensornumber is above zero.
Namespace UPP

    Public Class DaldatorParam_tCL : Inherits Classes.DaldatorParam__commonUpLoad

#Region "Construction / destruction"


        Public Sub New(ByVal device As Classes.DaldatorDevice)
            MyBase.New(device, New UPP.tclData)
            ParamText = "Clear time"
        End Sub


        ''' <summary>
        ''' Index 0 is "Off", 7 is "Clear External" and 8 is "AUTO".
        ''' </summary>
        Dim _tCL_array As String() = {"Off", "100ms", "250ms", "500ms", "1s", "5s", "25s", "Clear External", "AUTO"}
#End Region


#Region "Worker"

        ''' <summary>
        ''' No DeviceID filter; any device reaches the base.
        ''' </summary>
        Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse
            Return MyBase.doLoadParam(e)
        End Function
        Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As Structures.PortResponse

            Return MyBase.doUploadParam(e)

        End Function


        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' The sign is dropped and CInt rounds, so "4.4" becomes 4 and shows "1s".
            Return CInt(Math.Abs(Val(value)))
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim _v = CInt(GetValueMaskObject(value))
            ' Indexes 9 and above have no label and show an empty string.
            If (_v >= 0) AndAlso (_v < _tCL_array.Length) Then
                Return _tCL_array(_v)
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

        Public ReadOnly Property UppData_tCL() As UPP.tclData
            Get
                ' CType throws if UppData is not a tclData; the constructor always stores one.
                Return CType(UppData, UPP.tclData)
            End Get
        End Property


        ''' <summary>
        ''' Exposes the stored value converted to String on read.
        ''' </summary>
        Public Property tCL() As String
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
