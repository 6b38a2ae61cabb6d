' Decides from a device type string which suffix a protocol command needs. IsPulsar4 accepts
' exactly "T" or "X", FMAsupported accepts only "T", and GetCMD returns the protocol unchanged for
' any other type or for an empty one. The three functions are shared and hold no state.
Namespace Classes
    <Diagnostics.DebuggerNonUserCode()>
    Public Class Pulsar4
        ''' <summary>
        ''' Appends at most one letter to vProtocol. When vIsReadingRange is set, only "em" changes,
        ''' to "emr". Otherwise "et" stays as it is, "ms" gets a channel letter only for type "T",
        ''' and any other protocol gets r, g or f for RT, GT or FF, and nothing for other channels.
        ''' Examples: ("T", GT, "ms") gives "msg", ("X", GT, "ms") gives "ms", and ("X", FF, "em")
        ''' gives "emf".
        ''' </summary>
        Shared Function GetCMD(iD As String, vActiveChannel As Enums.Pulsar4Channel, vProtocol As String, vIsReadingRange As Boolean) As String
            If String.IsNullOrEmpty(iD) Then
                Return vProtocol
            Else
                If IsPulsar4(iD) Then
                    If vIsReadingRange = True Then
                        Select Case vProtocol
                            Case "et"
                            Case "em"
                                vProtocol = vProtocol & "r"
                            Case Else
                        End Select
                    Else
                        Select Case vProtocol
                            Case "et"

                            Case "ms"
                                Select Case iD
                                    Case "X"c

                                    Case "T"c
                                        Select Case vActiveChannel
                                            Case Enums.Pulsar4Channel.RT
                                                vProtocol = vProtocol & "r"
                                            Case Enums.Pulsar4Channel.GT
                                                vProtocol = vProtocol & "g"
                                            Case Enums.Pulsar4Channel.FF
                                                vProtocol = vProtocol & "f"
                                        End Select
                                End Select
                            Case Else
                                Select Case vActiveChannel
                                    Case Enums.Pulsar4Channel.RT
                                        vProtocol = vProtocol & "r"
                                    Case Enums.Pulsar4Channel.GT
                                        vProtocol = vProtocol & "g"
                                    Case Enums.Pulsar4Channel.FF
                                        vProtocol = vProtocol & "f"
                                End Select

                        End Select
                    End If

                End If
                Return vProtocol

            End If

        End Function
        ''' <summary>
        ''' Compares the whole string, so "T" returns True but "T1" returns False.
        ''' </summary>
        Shared Function FMAsupported(vType As String) As Boolean
            If String.IsNullOrEmpty(vType) Then
                Return False
            Else
                Select Case vType
                    Case "T"c
                        Return True
                    Case "X"c
                        Return False
                    Case Else
                        Return False
                End Select
            End If
        End Function

        ''' <summary>
        ''' Also a whole-string match: only "T" and "X" count, and Nothing or an empty string
        ''' returns False.
        ''' </summary>
        Shared Function IsPulsar4(vType As String) As Boolean
            If String.IsNullOrEmpty(vType) Then
                Return False
            Else
                Select Case vType
                    Case "T"c, "X"c
                        Return True
                    Case Else
                        Return False
                End Select
            End If
        End Function
    End Class
End Namespace
