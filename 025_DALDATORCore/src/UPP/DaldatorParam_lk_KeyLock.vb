' Holds the key lock as a three-way choice backed by lkData: 0 unlocked, 1 locked temporarily, 2
' locked permanently. A successful load reads the device's LockState and folds its ParamKeyLock
' value into one of those three numbers. An upload maps the number back to a ParamKeyLock value
' before the base sends it. Turning 0 into an unlock depends on the LockState kept from the last
' load, so a load must come before an upload. The parameter is offered only when bLCD is False and
' Sensornumber is 0.
Imports DALDATOR.Core.Enums

Namespace UPP

    Public Class DaldatorParam_lk_KeyLock : Inherits Classes.DaldatorParam__commonUpLoad

#Region "Construction / destruction"


        Public Sub New(ByVal device As Classes.DaldatorDevice)
            MyBase.New(device, New lkData())
            ParamText = "Keys"

        End Sub

#End Region

#Region "Mask"


#End Region

#Region "Worker"

        Protected Overrides Function doLoadParam(ByVal e As Classes.ParamLoadData) As Structures.PortResponse

            Select Case DeviceID

                Case DaldatorDevice.ID


#Region "Load"


                    ' The base load fills UppData_lk from the device before LockState is read.
                    Dim _response = MyBase.doLoadParam(e)

                    ' On failure, the loaded value stays as the base set it and the response is
                    ' returned unchanged.
                    If _response.Result = Enums.PortRequestResult.SUCCESS Then
                        'first getRangeUpp according to device
                        UppData_lk.RangeUpp.TryParse("02")
                        'now we can rely on that $LockState has the true state
                        Select Case CType(UppData_lk.LockState, ParamKeyLock)

                            ' Both unlock states collapse to 0; a LockState that matches none of
                            ' these cases leaves the loaded value untouched.
                            Case ParamKeyLock.Unlocked_UnlockTemporary, ParamKeyLock.UnlockPermanently
                                e.SetLoadedParam(0)
                            Case ParamKeyLock.LockTemporary : e.SetLoadedParam(1)
                            Case ParamKeyLock.LockPermanently : e.SetLoadedParam(2)

                        End Select
                    End If

                    Return _response

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function
        Public Overrides Function doUploadParam(ByVal e As Classes.ParamUploadData) As Structures.PortResponse

            Select Case DeviceID

                Case DaldatorDevice.ID

#Region "Upload"

                    ' The chosen combo index arrives in e.Value; the mask drops any sign, so "-1"
                    ' counts as 1.
                    Dim _v = GetValueMaskObject(e.Value)


                    ' 0 becomes the unlock that matches the current lock: LockTemporary gives
                    ' Unlocked_UnlockTemporary, and LockPermanently gives UnlockPermanently. When
                    ' LockState is already an unlock, e.Value stays as given.
                    If _v = 0 Then
                        Select Case UppData_lk.LockState
                            Case ParamKeyLock.LockTemporary : e.Value = ParamKeyLock.Unlocked_UnlockTemporary
                            Case ParamKeyLock.LockPermanently : e.Value = ParamKeyLock.UnlockPermanently
                        End Select
                    ElseIf _v = 1 Then
                        e.Value = ParamKeyLock.LockTemporary
                    ElseIf _v = 2 Then
                        e.Value = ParamKeyLock.LockPermanently
                    Else
                        ' Any other number, such as 3, throws before the base is called, so
                        ' nothing is uploaded.
                        Throw New ArgumentOutOfRangeException()
                    End If


                    ' e.Value now holds a ParamKeyLock value instead of the combo index.
                    Return MyBase.doUploadParam(e)

#End Region


                Case Else : Return Const_PortResponse_notSupported
            End Select
        End Function


        Protected Overrides Function GetValueMaskObject(ByVal value As Object) As Object
            Return Math.Abs(Val(value))
        End Function

        Protected Overrides Function GetValueDisplayText(ByVal value As Object) As String
            ' The masked number is compared against the numeric values of the four ParamKeyLock
            ' members; any other number shows the not-supported answer.
            Dim _v = GetValueMaskObject(value)

            If _v = ParamKeyLock.Unlocked_UnlockTemporary Then
                Return "Unlocked"
            ElseIf _v = ParamKeyLock.LockTemporary Then
                Return "Locked temporary"
            ElseIf _v = ParamKeyLock.UnlockPermanently Then
                Return "Locked permanently"
            ElseIf _v = ParamKeyLock.LockPermanently Then
                Return "Locked permanently"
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
                    ' Offered only when uppData_sc reports bLCD as False, and only on the
                    ' Sensornumber 0 channel.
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

        Public ReadOnly Property UppData_lk() As lkData
            Get
                ' CType throws if UppData is not an lkData; the constructor always stores one.
                Return CType(UppData, lkData)
            End Get
        End Property

        Public Property KeyLock() As ParamKeyLock
            Get
                Return ParamValueToObject
            End Get
            Set(ByVal value As ParamKeyLock)
                ParamValueToObject = value
            End Set
        End Property

#End Region

    End Class

End Namespace
