' Drives devcon.exe through the base process wrapper, choosing the copy that matches the operating
' system and bitness reported by the device manager properties. Supported commands are learned by
' running Help and matching its lines against the ExeDevconCommand names, which builds a flag mask
' that IsSupported checks before every typed RunCommand. A typed call turns an enum value and an
' optional IUSB into an argument line, stores the device in _T for the process events, and picks a
' timeout by command. TryShowMessage then turns a finished response into a reboot prompt, an error
' box or an information box, in that order.
Imports DALDATOR.Core.INTERFACEs
Imports System.Windows.Forms

Namespace Classes
Public Class ExeDevconWrapper
    Inherits ExeWrapper
    Implements DALDATOR.Core.INTERFACEs.IExeDevconWrapper

    ''' <summary>
    ''' Each path is built once, when the object is created, from the current directory at that
    ''' moment; a later change of directory does not move them.
    ''' </summary>
    Private _devconPath_w10_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w10\x86\devcon.exe")
    Private _devconPath_w10_amd64 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w10\amd64\devcon.exe")
    Private _devconPath_w8_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w8\x86\devcon.exe")
    Private _devconPath_w8_amd64 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w8\amd64\devcon.exe")
    Private _devconPath_w81_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w8.1\x86\devcon.exe")
    Private _devconPath_w81_amd64 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w8.1\amd64\devcon.exe")
    Private _devconPath_w7_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w7\x86\devcon.exe")
    Private _devconPath_w7_amd64 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\w7\amd64\devcon.exe")
    Private _devconPath_xp_vista_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\xp, vista\x86\devcon.exe")
    Private _devconPath_xp_vista_amd64 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\devcon\xp, vista\amd64\devcon.exe")

    Public Sub New(deviceManager As INTERFACEs.IDeviceManager)
        MyBase.New(deviceManager)
        ' Visual Basic runs this class's field initializers only after MyBase.New returns, so the
        ' base constructor's read of AppPath saw the path fields still unset; setting FileName
        ' again here points the process at a real devcon copy.
        Me.StartInfo.FileName = Me.AppPath
    End Sub

    ''' <summary>
    ''' Runs "Help" through the untyped RunCommand, which skips the IsSupported check and so cannot
    ''' recurse back into this method. Returns 0 when the run fails; otherwise returns the OR of
    ''' every enum value whose name starts some non-blank help line, ignoring case. For example, a
    ''' line "enable   Enable devices." sets the Enable bit.
    ''' </summary>
    Protected Overrides Function getSupportedFunctionsMethod() As Integer
        Dim response As Structures.ExeResponse = Me.RunCommand("Help")
        If Not response.IsSuccess Then Return 0
        Dim Liste As New List(Of String)
        Dim sr As IO.StreamReader = response.StandardOutput
        While Not sr.EndOfStream
            Dim sZeile As String = sr.ReadLine
            If Not String.IsNullOrEmpty(sZeile) Then Liste.Add(sZeile)
        End While

        Dim all As Int32
        Dim values As Int32() = System.[Enum].GetValues(GetType(DALDATOR.Core.Enums.ExeDevconCommand))
        Dim names As String() = System.[Enum].GetNames(GetType(DALDATOR.Core.Enums.ExeDevconCommand))
        For k = 0 To values.Length - 1
            Dim name As String = names(k)
            Dim value As String = values(k)

            Dim success As Boolean = False
            For Each l In Liste
                If l.ToUpper.StartsWith(name.ToUpper) Then
                    all = all Or value
                    success = True
                    Exit For
                End If
            Next
            ' Every enum name is logged to wrapperAnswers, with a not-supported prefix when no
            ' line matched, so the log lists the full command set after each query.
            If success Then
                Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperAnswers, name)
            Else
                Common.DeviceManager.Functions.DeviceManger.WriteLine(Common.DeviceManager.Functions.DeviceManger.StudySubject.wrapperAnswers, "<es wird NICHT unterstützt> " & name)
            End If

        Next
        Liste = Nothing
        values = Nothing
        names = Nothing
        Return all
    End Function

    ''' <summary>
    ''' The console dump reads the readers left by the run that just finished.
    ''' </summary>
    Public Overridable Overloads Sub RunCommandAndDebugResponses(usb As INTERFACEs.IUSB, devconCommand As Enums.ExeDevconCommand, ParamArray commandParam As String()) Implements DALDATOR.Core.INTERFACEs.IExeDevconWrapper.RunCommandAndDebugResponses
        Me.RunCommand(usb, devconCommand, commandParam)
        Me.debugResponses()
    End Sub

    ''' <summary>
    ''' With no device, the argument line is just the command name, and Rescan runs with no timeout.
    ''' </summary>
    Public Overridable Function Rescan() As Structures.ExeResponse Implements DALDATOR.Core.INTERFACEs.IExeDevconWrapper.Rescan
        Return Me.RunCommand(Nothing, Enums.ExeDevconCommand.Rescan)
    End Function

    ''' <summary>
    ''' Throws through ThrowCommandNotSupported when the Help mask lacks the command's bits. Without
    ''' a device, the argument line is the enum name plus any parameters. With a device, the IUSB
    ''' default property builds the line, and an empty VID returns Nothing before anything runs.
    ''' </summary>
    Public Overloads Function RunCommand(usb As INTERFACEs.IUSB, devconCommand As Enums.ExeDevconCommand, ParamArray commandParam As String()) As Structures.ExeResponse Implements DALDATOR.Core.INTERFACEs.IExeDevconWrapper.RunCommand
        If Not Me.IsSupported(CInt(devconCommand)) Then Common.DeviceManager.Functions.DeviceManger.ThrowCommandNotSupported(Me, devconCommand.ToString())
        Dim result As String
        If usb Is Nothing Then
            result = devconCommand.ToString
        Else
            If String.IsNullOrEmpty(usb.VID) Then Return Nothing
            result = usb(devconCommand, commandParam)
            ' The device has already folded the parameters into result, so clearing them keeps
            ' runCommand from appending them a second time.
            commandParam = Nothing
        End If
        If String.IsNullOrEmpty(result) Then Return Nothing
        ' _T carries the device into the starting and completed event arguments, and the base run
        ' clears it afterwards.
        Me._T = usb
        Select Case devconCommand

            ' These four commands wait for devcon without a limit, because the base treats its -1
            ' default as no timeout. Every other command is killed if it has not exited within
            ' 10000 ms.
            Case Enums.ExeDevconCommand.Enable, Enums.ExeDevconCommand.Disable, Enums.ExeDevconCommand.Update, Enums.ExeDevconCommand.Rescan
                Return Me.runCommand(CInt(devconCommand), result, commandParam)
            Case Else
                Return Me.runCommand(CInt(devconCommand), result, 10000, commandParam)
        End Select


    End Function

    ''' <summary>
    ''' Checks run in order: reboot first, then errors (error text or a positive exit code), then
    ''' info. suppressCriticalMsgBox suppresses both the error box and the information box.
    ''' </summary>
    Protected Overrides Function TryShowMessage(sender As IT, sError As String, sInfo As String, response As Structures.ExeResponse, suppressCriticalMsgBox As Boolean) As Boolean

        ' A reboot request wins over any error text. Both answers return True, and only Yes sends
        ' Reboot, which itself goes through the supported-command check.
        If response.IsRebootRequired Then
            If Me.DeviceManager.ShowMessage("The computer must be restarted. Restart now?", MsgBoxStyle.Exclamation, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                Me.RunCommand(Nothing, Enums.ExeDevconCommand.Reboot)
                Return True
            End If
            Return True
        End If
        If Not String.IsNullOrEmpty(sError) OrElse response.ExitCode > 0 Then
            ' The code line is added only for a failed run that the response has not flagged as a
            ' message box. For example, exit code 2 with a failure marker and no error text gives
            ' "ErrorCode 2 {Failure}"; when error text exists, this becomes a second line under
            ' it.
            If Not response.IsSuccess AndAlso Not response.isMessageBox AndAlso response.ExitCode <> 0 Then
                Dim s As String = response.ExitCode
                If response.DevconResponse.IsFailure Then
                    s += " {Failure}"
                ElseIf response.DevconResponse.IsSyntaxError Then
                    s += " {Syntax error}"
                End If
                s = String.Format("{0} {1}", "ErrorCode", s)
                If String.IsNullOrEmpty(sError) Then
                    sError = s
                Else
                    sError = String.Format("{0}{1}{2}", sError, vbNewLine, s)
                End If
            End If
            If Not String.IsNullOrEmpty(sError) AndAlso Not suppressCriticalMsgBox Then
                Me.ShowMessage(sender, sError, MsgBoxStyle.Critical)
                Return True
            End If
            ' An error path never reaches the information box, even when the error box is
            ' suppressed or there is no text to show.
            Return False
        End If

        If Not String.IsNullOrEmpty(sInfo) Then
            If suppressCriticalMsgBox Then Return False

            Me.ShowMessage(sender, sInfo, MsgBoxStyle.Information)
            Return True
        End If

        Return False

    End Function

    Public Overrides ReadOnly Property Type As Enums.ExeWrapperType
        Get
            Return Enums.ExeWrapperType.Devcon
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum name followed by the literal placeholder {1}, so Enable gives "Enable {1}";
    ''' an unsupported command goes through ThrowCommandNotSupported instead.
    ''' </summary>
    Public Overrides ReadOnly Property CommandFormattedLine(ByVal cmd As Integer) As String
        Get
            Dim devconCommand As Enums.ExeDevconCommand = cmd

            If Not Me.IsSupported(devconCommand) Then
                Return Common.DeviceManager.Functions.DeviceManger.ThrowCommandNotSupported(Me, devconCommand.ToString)
            End If

            Return String.Format("{0} {1}", devconCommand.ToString, "{1}")
        End Get
    End Property

    ''' <summary>
    ''' Unlisted operating systems fall back to the Windows 10 copy of the matching bitness. A
    ''' bitness other than x86 or x64 leaves the result Nothing, so the file-exists checks fail and
    ''' CanLaunch is false.
    ''' </summary>
    Protected Overrides ReadOnly Property AppPath As String
        Get
            Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                Case Enums.OperationSystemBitType.x86
                    Select Case Common.DeviceManager.Properties.DeviceManger.OP
                        Case Enums.OperationSystemType.win10
                            Return Me._devconPath_w10_x86
                        Case Enums.OperationSystemType.win8
                            Return Me._devconPath_w8_x86
                        Case Enums.OperationSystemType.Wind7
                            Return Me._devconPath_w7_x86
                        Case Enums.OperationSystemType.WinXP, Enums.OperationSystemType.Vista
                            Return Me._devconPath_xp_vista_x86
                        Case Else
                            Return Me._devconPath_w10_x86
                    End Select
                Case Enums.OperationSystemBitType.x64
                    Select Case Common.DeviceManager.Properties.DeviceManger.OP
                        Case Enums.OperationSystemType.win10
                            Return Me._devconPath_w10_amd64
                        Case Enums.OperationSystemType.win8
                            Return Me._devconPath_w8_amd64
                        Case Enums.OperationSystemType.Wind7
                            Return Me._devconPath_w7_amd64
                        Case Enums.OperationSystemType.WinXP, Enums.OperationSystemType.Vista
                            Return Me._devconPath_xp_vista_amd64
                        Case Else
                            Return Me._devconPath_w10_amd64
                    End Select
            End Select
        End Get
    End Property

End Class
End Namespace
