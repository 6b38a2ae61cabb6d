' Runs the devcon hwids command for a USB device through its device manager and extracts the
' hardware ID from the output. A missing link in the chain or an unsuccessful run leaves the
' structure at its defaults, so Valid is False.
Namespace Structures

    <Diagnostics.DebuggerDisplay("{ToString}")>
    Public Structure ExeDevconHwidsCommand


#Region "Values"

        Private _hwids As String

        Private _response As ExeResponse

#End Region

        Overrides Function ToString() As String
            If Valid Then
                Return String.Format("hwids={0}", hwids)
            Else
                Return "<Bad Response>"
            End If
        End Function


#Region "Devcon"

        Sub New(usb As INTERFACEs.IUSB)
            Me.New(usb, "")
        End Sub

        Sub New(usb As INTERFACEs.IUSB, sPART As String)
            If usb Is Nothing Then Exit Sub
            If usb.DeviceManager Is Nothing Then Exit Sub
            If usb.DeviceManager.Devcon Is Nothing Then Exit Sub
            _response = usb.DeviceManager.Devcon.RunCommand(usb, Enums.ExeDevconCommand.hwids, sPART)

            Select Case _response.IsSuccess
                ' Empty output resets _response to its default, whose IsSuccess is False. Valid
                ' then turns False and ToString gives <Bad Response>.
                Case True : Dim s As String = _response.StandardOutputReadToEnd
                    If String.IsNullOrEmpty(s) Then
                        _response = Nothing
                    Else
                        Dim pre As Boolean = False
                        For Each si As String In s.Split(vbCrLf)
                            ' pre comes from the previous piece, so the piece after the header is
                            ' the one taken. Example: a header piece Hardware IDs: followed by ABC
                            ' sets hwids to ABC and returns. Without a header, hwids stays Nothing
                            ' while Valid stays True.
                            If pre Then
                                s = si.Replace(vbLf, String.Empty)
                                s = Trim(s)
                                _hwids = s
                                'sollte eigentlich nur eine Zeile sein
                                Exit Sub
                            End If
                            si = si.ToUpper
                            ' The header test is upper-cased and loose: the S check passes for any
                            ' S on the line, not only a trailing one.
                            pre = si.Contains("Hardware".ToUpper) AndAlso si.Contains("ID".ToUpper) AndAlso si.Contains("s".ToUpper)
                        Next
                    End If
            End Select
        End Sub

        ReadOnly Property hwids As String
            Get
                Return _hwids
            End Get
        End Property

        ReadOnly Property Valid As Boolean
            Get
                Return _response.IsSuccess
            End Get
        End Property

        ReadOnly Property Response As ExeResponse
            Get
                Return _response
            End Get
        End Property


#End Region


    End Structure

End Namespace
