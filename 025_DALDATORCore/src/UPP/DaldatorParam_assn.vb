' Builds eight per-output mode parameters, OUT1 to OUT8, each passing its index to the output mode
' base so that asData uses the numbered command. Each is offered only on ANALOG8 hardware that
' reports at least that many outputs. Code 3 displays "0...10V" instead of the base text.
Namespace UPP

    Public Class DaldatorParam_assn_OUT_List : Inherits Generic.List(Of DaldatorParam_assn_OUT)
        Public Sub New(device As Classes.DaldatorDevice)
            ' The list always holds eight entries; ParamSupported hides those beyond the device's
            ' OutCnt.
            For nOUT = 1 To 8
                Me.Add(New DaldatorParam_assn_OUT(device, nOUT))
            Next
        End Sub
    End Class
    Public Class DaldatorParam_assn_OUT : Inherits DaldatorParam_as_OUT

        Friend _nOUT As Integer
        Public Sub New(device As Classes.DaldatorDevice, nOUT As Integer)
            MyBase.New(device, nOUT)
            _nOUT = nOUT
            ParamText = String.Format("OUT{0} /MODE", _nOUT)
        End Sub

        Protected Overrides Function GetValueDisplayText(value As Object) As String
            If GetValueMaskObject(value) = 3 Then
                Return "0...10V"
            Else : Return MyBase.GetValueDisplayText(value)
            End If
        End Function

        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DaldatorDevice.ID
                        If Me.Sensornumber = 0 Then
                            With DaldatorDevice.DeviceHwSate.uppData_sc
                                ' With OutCnt 4, OUT1 to OUT4 are supported and OUT5 to OUT8
                                ' return False.
                                If .HwVariant_ANALOG8 AndAlso (.OutCnt >= _nOUT) Then
                                    Return True
                                End If
                            End With
                        End If
                        Return False
                    Case Else : Return False
                End Select
            End Get
        End Property

    End Class
End Namespace
