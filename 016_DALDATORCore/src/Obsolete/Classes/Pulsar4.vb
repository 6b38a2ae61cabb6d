Namespace Obsolete.Classes
''' <summary>
''' Shared helpers only. The class holds no state, so calls from several devices do not affect one
''' another.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()> _
Public Class Pulsar4

    ''' <summary>
    ''' Gets Protocol. Checks also if ther is a special for the pulsar
    ''' </summary>
    ''' <param name="iD">iD of the device</param>
    ''' <param name="vActiveChannel">Active channel of the device</param>
    ''' <param name="vProtocol">Protocol that should send to the device</param>
    ''' <param name="vIsReadingRange">True if the range is read</param>
    Shared Function GetCMD(ByVal iD As String, ByVal vActiveChannel As Core.Enums.Pulsar4Channel, ByVal vProtocol As String, ByVal vIsReadingRange As Boolean) As String
        ' An empty or Nothing iD returns the command unchanged, with no channel suffix.
        If String.IsNullOrEmpty(iD) Then Return vProtocol

        ' Suffixes are only ever added for iDs that IsPulsar4 accepts.
        If IsPulsar4(iD) Then
            If vIsReadingRange Then
                Select Case vProtocol
                    Case "et"
                    ' When reading a range, "em" becomes "emr". "et" and all other commands stay
                    ' unchanged.
                    Case "em" : vProtocol &= "r"
                End Select
            Else
                Select Case vProtocol
                    Case "et" ' Nothing to do
                    ' For "ms", only the T case appends a channel letter. The X case and other iDs
                    ' leave "ms" as it is.
                    Case "ms"
                        Select Case iD
                            Case "X" ' Nothing to do
                            Case "T"
                                Select Case vActiveChannel
                                    Case Core.Enums.Pulsar4Channel.RT : vProtocol &= "r"
                                    Case Core.Enums.Pulsar4Channel.GT : vProtocol &= "g"
                                    Case Core.Enums.Pulsar4Channel.FF : vProtocol &= "f"
                                End Select
                        End Select
                    ' Every command other than "et" and "ms" gets the channel letter, e.g. "xy"
                    ' with GT becomes "xyg". A channel outside RT, GT and FF adds nothing.
                    Case Else
                        Select Case vActiveChannel
                            Case Core.Enums.Pulsar4Channel.RT : vProtocol &= "r"
                            Case Core.Enums.Pulsar4Channel.GT : vProtocol &= "g"
                            Case Core.Enums.Pulsar4Channel.FF : vProtocol &= "f"
                        End Select
                End Select
            End If
        End If

        Return vProtocol
    End Function

    ''' <summary>
    ''' Checks if the commando can be send to this pulsar 
    ''' </summary>
    ''' <param name="vType">iD to check</param>
    Public Shared Function FMAsupported(ByVal vType As String) As Boolean
        ' An empty or Nothing type is never supported.
        If String.IsNullOrEmpty(vType) Then Return False

        Select Case vType
            Case "T" : Return True
            Case "X" : Return False
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Checks if device is pulsar 4 
    ''' </summary>
    ''' <param name="vType">iD string</param>
    Public Shared Function IsPulsar4(ByVal vType As String) As Boolean
        ' An empty or Nothing type is never treated as this device.
        If String.IsNullOrEmpty(vType) Then Return False

        Select Case vType
            Case "T", "X" : Return True
            Case Else : Return False
        End Select
    End Function

End Class
End Namespace
