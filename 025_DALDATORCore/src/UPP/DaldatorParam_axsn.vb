' Builds eight per-output reference parameters, OUT1 to OUT8, each creating an axData for its own
' output index through the reference base. Each is offered only on ANALOG8 hardware that reports
' at least that many outputs.
Namespace UPP

    Public Class DaldatorParam_axsn_OutRef_List : Inherits Generic.List(Of DaldatorParam_axsn_OutRef)
        Public Sub New(device As Classes.DaldatorDevice)
            For nOUT = 1 To 8
                Me.Add(New DaldatorParam_axsn_OutRef(device, nOUT))
            Next
        End Sub
    End Class
    Partial Public Class DaldatorParam_axsn_OutRef : Inherits Classes.DaldatorParam_ax_OUTref

        Public Sub New(device As Classes.DaldatorDevice, nOUT As Integer)
            MyBase.New(device, nOUT)
            ' The index is kept in __nOUTPUT for the support test below.
            __nOUTPUT = nOUT
            ParamText = String.Format("OUT{0} /REF", __nOUTPUT)
        End Sub
        Public Overrides ReadOnly Property ParamSupported() As Boolean
            Get
                Select Case DeviceID
                    Case DaldatorDevice.ID
                        If Me.Sensornumber = 0 Then
                            With DaldatorDevice.DeviceHwSate.uppData_sc
                                ' With OutCnt 2, only OUT1 and OUT2 are supported.
                                If .HwVariant_ANALOG8 AndAlso (.OutCnt >= __nOUTPUT) Then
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
