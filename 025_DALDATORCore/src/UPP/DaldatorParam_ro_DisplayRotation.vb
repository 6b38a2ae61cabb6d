' Holds the display rotation as a Param600DisplayRotation value backed by roData. Load and upload
' pass through to the common upload base only for the Daldator device. The value is shown as 0°,
' 90°, 180° or 270°. The parameter is offered only when bLCD is False and Sensornumber is 0.
Imports DALDATOR.Core.Enums

Namespace UPP

    Public Class DaldatorParam_ro_DisplayRotation : Inherits Classes.DaldatorParam__commonUpLoad

#Region "Construction / destruction"


        Public Sub New(ByVal device As Classes.DaldatorDevice)
            MyBase.New(device, New roData())
            ParamText = "Display"
        End Sub

#End Region

#Region "Worker"

        Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse

            ' Only the Daldator device is served. Any other DeviceID gets the not-supported
            ' response.
            Select Case DeviceID

                Case DaldatorDevice.ID


#Region "Load"


                    Return MyBase.doLoadParam(e)

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function
        ''' <summary>
        ''' Same device filter as loading; e goes to the base with no value mapping.
        ''' </summary>
        Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As Structures.PortResponse

            Select Case DeviceID

                Case DaldatorDevice.ID


#Region "Upload"


                    Return MyBase.doUploadParam(e)

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function


        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            ' Unlike the sibling parameters, no Math.Abs is applied, so a negative number keeps
            ' its sign. The Double is rounded to the enum's underlying integer.
            Return CType(Val(value), Param600DisplayRotation)
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            Dim _v = GetValueMaskObject(value)

            ' Comparisons are against four enum members; any other number, including one not
            ' defined in the enum, shows the not-supported answer.
            If _v = Param600DisplayRotation.R0 Then
                Return "0°"
            ElseIf _v = Param600DisplayRotation.R90 Then
                Return "90°"
            ElseIf _v = Param600DisplayRotation.R180 Then
                Return "180°"
            ElseIf _v = Param600DisplayRotation.R270 Then
                Return "270°"
            Else
                Return Const_PortResponse_notSupported.Answer
            End If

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
                    ' Same support rule as the key lock: bLCD must be False, and only the
                    ' Sensornumber 0 channel qualifies.
                    Case DaldatorDevice.ID : Return Not DaldatorDevice.DeviceHwSate.uppData_sc.bLCD AndAlso Sensornumber = 0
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

        Public ReadOnly Property UppData_ro() As roData
            Get
                ' CType throws if UppData is not a roData; the constructor always stores one.
                Return CType(UppData, roData)
            End Get
        End Property

        Public Property DisplayRotation() As Param600DisplayRotation
            Get
                ' Reads the stored value converted to Param600DisplayRotation and writes the enum
                ' back.
                Return ParamValueToObject
            End Get
            Set(ByVal value As Param600DisplayRotation)
                ParamValueToObject = value
            End Set
        End Property

#End Region

    End Class

End Namespace
