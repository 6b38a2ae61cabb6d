' Recognizes device type codes and builds protocol command strings for them. Type codes are the
' decimal text of a character code, such as "84" for T and "88" for X, so the letters themselves
' never match. GetCMD adds a one-letter suffix only for codes that IsPulsar4 accepts.
Imports System.Runtime.CompilerServices

Namespace Classes
<DebuggerNonUserCode()>
Public Class Pulsar4

    Public Shared Function IsPulsar4(ByVal vType As String) As Boolean
        If String.IsNullOrEmpty(vType) Then Return False
        Select Case vType
            Case CStr(AscW("T"c)), CStr(AscW("X"c))
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Only the T code, "84", returns True; X and every other value give False.
    ''' </summary>
    Public Shared Function FMAsupported(ByVal vType As String) As Boolean
        If String.IsNullOrEmpty(vType) Then Return False
        Select Case vType
            Case CStr(AscW("T"c))
                Return True
            Case CStr(AscW("X"c))
                Return False
        End Select
        Return False
    End Function

    Public Shared Function GetCMD(ByVal iD As String,
                           ByVal vActiveChannel As DALDATOR.Framework.Core.Enums.Pulsar4Channel,
                           ByVal vProtocol As String,
                           ByVal vIsReadingRange As Boolean) As String

        ' An empty id, or one that IsPulsar4 rejects, returns vProtocol unchanged, and "et" is
        ' never changed.
        If String.IsNullOrEmpty(iD) Then Return vProtocol
        If IsPulsar4(iD) Then
            ' When a range is being read, only "em" gains "r", giving "emr".
            If vIsReadingRange Then
                Select Case vProtocol
                    Case "et"
                    Case "em"
                        vProtocol = vProtocol + "r"
                    Case Else
                End Select
            Else
                Select Case vProtocol
                    Case "et"
                    ' "ms" gets a channel letter only for the T code: "84" with GT gives "msg",
                    ' while "88" leaves it as "ms".
                    Case "ms"
                        Select Case iD
                            Case CStr(AscW("X"c))
                            Case CStr(AscW("T"c))
                                Select Case vActiveChannel
                                    Case Enums.Pulsar4Channel.RT
                                        vProtocol = vProtocol + "r"
                                    Case Enums.Pulsar4Channel.GT
                                        vProtocol = vProtocol + "g"
                                    Case Enums.Pulsar4Channel.FF
                                        vProtocol = vProtocol + "f"
                                End Select
                        End Select
                    ' Any other protocol gets r, g or f for RT, GT or FF on both types; for
                    ' example, "ab" with RT gives "abr". Any other channel value leaves it
                    ' unchanged.
                    Case Else
                        Select Case vActiveChannel
                            Case Enums.Pulsar4Channel.RT
                                vProtocol = vProtocol + "r"
                            Case Enums.Pulsar4Channel.GT
                                vProtocol = vProtocol + "g"
                            Case Enums.Pulsar4Channel.FF
                                vProtocol = vProtocol + "f"
                        End Select
                End Select
            End If
        End If
        Return vProtocol
    End Function

End Class
End Namespace
