' Holds the decoded result of one DPInst run, built from the process exit code and its argument
' text. The top two bits give failure or reboot, and the three low bytes give driver counts. The
' Is… flags only mirror ExitError, so they never disagree with it.
Imports DALDATOR.Core.Enums

Namespace Structures
    Public Structure ExeDPInstResponse

#Region "Properties"

        Public ExitError As ExeDPInstExitError
        Public IsRebootRequired As Boolean
        Public IsFailedInstalling As Boolean
        Public IsFailedUninstalling As Boolean
        Public IsSuccess As Boolean
        Public InstalledDriverCount_AndCopiedToDIFxDriverStore As Integer
        Public InstalledDriverCount_ButNotCopiedToDIFxDriverStore As Integer
        Public NoneUnInstalledDriverCount As Integer

#End Region

#Region "Constructor"
        ''' <summary>
        ''' Decodes a DPInst exit code. args only decides whether a failure counts as an uninstall
        ''' (prefix "/U") or an install (prefix "/PATH" or anything else), ignoring case.
        ''' </summary>
        Public Sub New(ByVal args As String, ByVal exitCode As Integer)
            ' Hex of a negative Integer already gives eight digits, so the loop only pads
            ' non-negative codes: 258 gives "102" and becomes "00000102". The Mid calls below rely
            ' on exactly eight characters.
            Dim s As String = Hex(exitCode)
            Do Until s.Length = 8
                s = "0" & s
            Loop

            Dim ExitCodeDWORD As Long = CLng("&H" & s)
            Dim criticalError As Long = CLng("&H80000000")
            Dim restartRequired As Long = CLng("&H40000000")
            ' Not binds more loosely than <> in Visual Basic, so this is true when the top bit is
            ' set. Because this test comes first, a code with both top bits set counts as a
            ' failure rather than a reboot, and a Nothing args leaves FailedInstalling.
            If Not (ExitCodeDWORD And criticalError) <> criticalError Then
                ExitError = ExeDPInstExitError.FailedInstalling
                If Not args Is Nothing Then
                    If args.ToUpper.StartsWith("/U") Then
                        ' uninstallation
                        ExitError = ExeDPInstExitError.FailedUninstalling
                    ElseIf args.ToUpper.StartsWith("/PATH") Then
                        ' installation
                        ExitError = ExeDPInstExitError.FailedInstalling
                    End If
                End If
            ElseIf (ExitCodeDWORD And restartRequired) = restartRequired Then
                ExitError = ExeDPInstExitError.RebootRequired
            End If

            ' since it's a hex, format the btye groups as hex
            Dim tmpSubstring As String = Mid(s, 3, 2)

            ' Example: exit code &H40000102 gives s = "40000102". The restart bit makes it
            ' RebootRequired, and the bytes "00", "01" and "02" give 0 not uninstalled, 1
            ' installed but not copied, and 2 installed and copied.
            NoneUnInstalledDriverCount = CLng("&H" & tmpSubstring)
            tmpSubstring = Mid(s, 5, 2)

            InstalledDriverCount_ButNotCopiedToDIFxDriverStore = CLng("&H" & tmpSubstring)
            tmpSubstring = Mid(s, 7, 2)

            InstalledDriverCount_AndCopiedToDIFxDriverStore = CLng("&H" & tmpSubstring)


            IsRebootRequired = (ExitError = ExeDPInstExitError.RebootRequired)
            IsFailedInstalling = (ExitError = ExeDPInstExitError.FailedInstalling)
            IsFailedUninstalling = (ExitError = ExeDPInstExitError.FailedUninstalling)
            IsSuccess = (ExitError = ExeDPInstExitError.None)
        End Sub
#End Region

    End Structure
End Namespace
