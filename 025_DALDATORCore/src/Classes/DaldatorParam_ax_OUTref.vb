' Holds the output reference setting as a choice of sensor for one output. The constructors build
' an axData for an output index and hand it to the common upload base. Load and upload pass
' through to that base only for the Daldator device. The stored number is shown as the matching
' sensor name from DeviceSensors1, with 0 shown as "None". Whether the parameter is offered
' depends on Sensornumber and the hardware state in uppData_sc, and ParamSupported also checks the
' instance's runtime type.
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.UPP

Namespace Classes
Public Class DaldatorParam_ax_OUTref : Inherits DaldatorParam__commonUpLoad

    Public Sub New(ByVal device As DaldatorDevice)
        Me.New(device, 0)
    End Sub
    ''' <summary>
    ''' nOUT goes unchanged into axData, and ParamText is assigned after the base call.
    ''' </summary>
    Public Sub New(ByVal device As DaldatorDevice, ByVal nOUT As Integer)
        MyBase.New(device, New UPP.axData(nOUT))
        ParamText = "OUT /REF"
    End Sub
    ''' <summary>
    ''' Accepts any prepared UppData and does not set ParamText.
    ''' </summary>
    Friend Sub New(ByVal device As DaldatorDevice, uppDataValue As UPP.UppData)
        MyBase.New(device, uppDataValue)
    End Sub

    ''' <summary>
    ''' Only DaldatorDevice.ID reaches the base load; any other device ID gets the not-supported
    ''' response without calling the base.
    ''' </summary>
    Protected Overrides Function doLoadParam(ByVal e As ParamLoadData) As Structures.PortResponse

        Select Case DeviceID

            Case DaldatorDevice.ID


#Region "Load"

                Return MyBase.doLoadParam(e)

#End Region


            Case Else : Return Const_PortResponse_notSupported
        End Select
    End Function
    Public Overrides Function doUploadParam(ByVal e As ParamUploadData) As Structures.PortResponse

        Select Case DeviceID

            Case DaldatorDevice.ID


#Region "Upload"

                Return MyBase.doUploadParam(e)

#End Region


            Case Else : Return Const_PortResponse_notSupported
        End Select
    End Function

    ''' <summary>
    ''' Val reads the leading number of the value's text and Math.Abs drops the sign, so "-2"
    ''' becomes 2 and text with no leading digits becomes 0.
    ''' </summary>
    Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
        Return Math.Abs(Val(value))
    End Function

    Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
        ' CInt rounds the masked Double, with halves going to even, so 2.5 gives 2.
        Dim _p = CInt(GetValueMaskObject(value))
        ' The index must lie between 0 and SensorCount, and the count must match the name array's
        ' length; otherwise "??" is shown instead of reading the array.
        If Not (_p < 0 OrElse _p > DaldatorDevice.DeviceSensors1.SensorCount OrElse DaldatorDevice.DeviceSensors1.SensorCount <> DaldatorDevice.DeviceSensors1.SensorNameArray.Length) Then
            If _p = 0 Then
                Return "None"
            Else
                ' Sensor numbers start at 1, so with three sensors the value 2 shows
                ' SensorNameArray(1).
                Return DaldatorDevice.DeviceSensors1.SensorNameArray(_p - 1)
            End If
        Else
            Return "??"
        End If
    End Function

    Protected Overrides Function CreateParamMask() As System.Windows.Forms.Control
        Return Me.CreateParamMask_ComboBox
    End Function

    Public Overrides ReadOnly Property ParamSupported() As Boolean
        Get
            Select Case DeviceID
                Case DaldatorDevice.ID
                    ' Only the Sensornumber 0 channel can offer this; the ANALOG8 branch returns
                    ' nothing and ends at False.
                    If Me.Sensornumber = 0 Then
                        With DaldatorDevice.DeviceHwSate.uppData_sc
                            If .HwVariant_ANALOG8 Then
                            ElseIf .HwVariant_ANALOG1 OrElse (.HwVariant = DALDATOR.Core.UPP.scData.Hardware_Variant.KONVBOX) Then


                                ' Derived types also reach this code. They must be tested before
                                ' DaldatorParam_ax_OUTref, because every instance here is one. The
                                ' Sp1 types compare Sp1Cnt, and this class compares OutCnt.
                                If TypeOf Me Is DaldatorParam_ss_Sp1Source Then
                                    Return (.Sp1Cnt = 1)
                                ElseIf TypeOf Me Is DaldatorParam_sx_Sp1Ref Then
                                    Return (.Sp1Cnt = 1)
                                ElseIf TypeOf Me Is DaldatorParam_ax_OUTref Then
                                    Return (.OutCnt = 1)
                                End If

                            End If
                        End With
                    End If
                    ' Reached for ANALOG8 or any other hardware variant, for a nonzero
                    ' Sensornumber, or for a runtime type that matches none of the tests.
                    Return False
                Case Else : Return False
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property ParamMaskEnabled() As Boolean
        Get
            Select Case DeviceID
                ' The combo box has sensor names to choose from only when the device reports at
                ' least one sensor, so the mask is enabled only then.
                Case DaldatorDevice.ID : Return DaldatorDevice.DeviceSensors1.SensorCount > 0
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

    ''' <summary>
    ''' Returns the base UppData as axData through an implicit conversion; the public constructors
    ''' always store an axData.
    ''' </summary>
    Public Overridable ReadOnly Property uppData_ax() As UPP.axData
        Get
            Return UppData
        End Get
    End Property

    Public Overridable Property IOUT_Sensornumber() As Integer
        Get
            Return ParamValueToObject
        End Get
        Set(value As Integer)
            ParamValueToObject = value
        End Set
    End Property

End Class
End Namespace
