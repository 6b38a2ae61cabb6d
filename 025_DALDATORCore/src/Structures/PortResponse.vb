' Pairs a reply text with a request result and marks whether the text starts with "no" or "ok".
Imports Microsoft.VisualBasic
Imports System
Imports System.Diagnostics

Namespace Structures

<DebuggerDisplay("{ToString}")> _
<DebuggerNonUserCode()> _
Public Structure PortResponse

    Public Sub New(ByVal answer As String, ByVal result As DALDATOR.Core.Enums.PortRequestResult)
        Me.Answer = answer
        Me.Result = result

        Me.Answer_no = False
        Me.Answer_ok = False

        ' The check is case-sensitive; Nothing or empty leaves both flags False. On FAILED,
        ' TcpPort stores the exception message here, so the flags then reflect that text.
        If Not String.IsNullOrEmpty(answer) Then
            If answer.StartsWith("no") Then
                Me.Answer_no = True

            ElseIf answer.StartsWith("ok") Then
                Me.Answer_ok = True

            End If
        End If

    End Sub

    Public ReadOnly Answer As String
    Public ReadOnly Answer_no As Boolean
    Public ReadOnly Answer_ok As Boolean
    Public ReadOnly Result As DALDATOR.Core.Enums.PortRequestResult

    Public Overrides Function ToString() As String
        Return String.Format("{0}, ANSWER={1}", Result.ToString(), Answer)

    End Function

End Structure
End Namespace
