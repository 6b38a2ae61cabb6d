' Holds an output mode as a numeric code backed by asData. The output index given to the
' constructor goes into asData, which builds a numbered command for indexes above zero and the
' plain one for zero. Load and upload pass through to the common upload base only for the Daldator
' device, and codes are shown as signal range text. This single-output form is offered only on
' ANALOG1 or KONVBOX hardware with exactly one output.
Namespace UPP
Public Class DaldatorParam_as_OUT : Inherits Classes.DaldatorParam__commonUpLoad


    ''' <summary>
    ''' Index 0 makes asData use its unnumbered command.
    ''' </summary>
    Public Sub New(ByVal device As Classes.DaldatorDevice)
        Me.New(device, 0)
    End Sub
    Public Sub New(ByVal device As Classes.DaldatorDevice, ByVal nOUT As Integer)
        ' For nOUT 3, the asData command becomes "ass3".
        MyBase.New(device, New UPP.asData(nOUT))
        ParamText = "OUT /MODE"
    End Sub

    ''' <summary>
    ''' Any device other than DaldatorDevice.ID gets the not-supported response without reaching the
    ''' base.
    ''' </summary>
    Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse

        Select Case DeviceID

            Case DaldatorDevice.ID


#Region "Load"

                Return MyBase.doLoadParam(e)

#End Region


            Case Else : Return Const_PortResponse_notSupported
        End Select
    End Function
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
        ' Val reads the leading number and Math.Abs drops the sign, so "-1" becomes 1 and shows
        ' "4..20mA".
        Return Math.Abs(Val(value))
    End Function

    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
        ' Codes 0 to 4 map to the ranges below, and any other code shows the not-supported answer.
        ' DaldatorParam_assn_OUT replaces the text for code 3.
        Dim _v = GetValueMaskObject(value)
        ' _v is typed Object, so each comparison converts the boxed Double at run time.
        If _v = 0 Then
            Return "0..20mA"
        ElseIf _v = 1 Then
            Return "4..20mA"
        ElseIf _v = 2 Then
            Return "0...5V"
        ElseIf _v = 3 Then
            Return "Thermo. Type K"
        ElseIf _v = 4 Then
            Return "Thermo. Type J"
        Else
            ' A code such as 5 shows the not-supported answer text instead of a range.
            Return Const_PortResponse_notSupported.Answer
        End If

    End Function

    Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
        Return Me.CreateParamMask_ComboBox
    End Function

    Public Overrides ReadOnly Property ParamSupported() As Boolean
        Get
            Select Case DeviceID
                Case DaldatorDevice.ID
                    ' Offered only when Sensornumber is zero. ANALOG8 hardware falls through to
                    ' False here; its outputs are offered through DaldatorParam_assn_OUT instead.
                    If Me.Sensornumber = 0 Then
                        With DaldatorDevice.DeviceHwSate.uppData_sc
                            If .HwVariant_ANALOG8 Then
                            ElseIf .HwVariant_ANALOG1 OrElse (.HwVariant = DALDATOR.Core.UPP.scData.Hardware_Variant.KONVBOX) Then
                                ' True only for exactly one output; hardware reporting two or more
                                ' outputs gets False here.
                                Return .OutCnt = 1
                            End If
                        End With
                    End If
                    Return False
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

    Public ReadOnly Property UppData_as() As UPP.asData
        Get
            ' CType throws if UppData is not an asData; both public constructors store one.
            Return CType(UppData, UPP.asData)
        End Get
    End Property

    ''' <summary>
    ''' set/get OutputRange
    ''' </summary>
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
