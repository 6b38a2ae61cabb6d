' Runs the DPInst driver installer that matches the system's bitness and turns its result into
' messages for the user. The constructor fixes the executable path from AppPath, and
' CommandFormattedLine supplies argument templates for install and remove. TryShowMessage takes
' the parsed ExeResponse and chooses between a reboot prompt, an error box and an info box. It
' returns True whenever it handled the response itself and False when nothing was shown.
Imports DALDATOR.Core.Common
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Structures


Namespace Classes
Public Class ExeDPInstWrapper
    Inherits ExeWrapper
    Implements IExeDPInstWrapper
    ''' <summary>
    ''' All three executables sit in a "usb drivers" folder under the current directory.
    ''' </summary>
    Private _DPInstPath_x86 As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\DPInst_x86.exe")
    Private _DPInstPath_x64_AMD As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\DPInst_AMD64.exe")
    Private _DPInstPath_x64_IA As String = String.Concat(DirectoryEx.CcDir(CurDirectory), "usb drivers\DPInst_IA64.exe")
    Public Sub New(ByVal deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
        ' AppPath is read only here, so the bitness at construction decides the executable; an
        ' unrecognised bitness leaves the file name as Nothing.
        MyClass.StartInfo.FileName = Me.AppPath
    End Sub
#Region "_"
    Protected Overrides Function getSupportedFunctionsMethod() As Integer
        Return 6
    End Function
    Protected Overrides Function TryShowMessage(ByVal sender As IT, ByVal sError As String, ByVal sInfo As String, ByVal response As ExeResponse, ByVal suppressCriticalMsgBox As Boolean) As Boolean
        ' A needed reboot takes precedence: whatever the user answers, True is returned and no
        ' error or info message follows.
        If response.IsRebootRequired Then
            Select Case DeviceManager.ShowMessage("The computer must be restarted. Restart now?", MsgBoxStyle.Exclamation, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button1)
                Case DialogResult.Yes
                    DeviceManager.Reboot()
                    Return True
                Case Else
                    Return True
            End Select
        End If
        ' A clean success skips the error branch and goes straight to the info message.
        If String.IsNullOrEmpty(sError) AndAlso response.IsSuccess Then GoTo okOperation
        ' Only a failed run that showed no message box of its own and has a nonzero exit code gets
        ' exit-code text. For example, FailedInstalling with a count of 2 yields "Failed
        ' installing 2 driver(s)", placed on a new line after any error text from the caller.
        If Not response.IsSuccess AndAlso Not response.isMessageBox AndAlso response.ExitCode <> 0 Then
            Dim sError__exeError As String = String.Format("{0} {1}", "ErrorCode", response.ExitCode)
            Select Case response.DPInstResponse.ExitError
                Case ExeDPInstExitError.FailedInstalling : sError__exeError = String.Format("Failed installing {0} driver(s)", response.DPInstResponse.NoneUnInstalledDriverCount)
                Case ExeDPInstExitError.FailedUninstalling : sError__exeError = String.Format("Failed uninstalling {0} driver(s)", response.DPInstResponse.NoneUnInstalledDriverCount)
            End Select
            If String.IsNullOrEmpty(sError) Then
                sError = sError__exeError
            Else
                sError = String.Format("{0}{1}{2}", sError, vbNewLine, sError__exeError)
            End If
        End If
        ' With no error text, or with critical boxes suppressed, the function returns False and
        ' never reaches the info branch.
        If String.IsNullOrEmpty(sError) OrElse suppressCriticalMsgBox Then GoTo cont
        ShowMessage(sender, sError, MsgBoxStyle.Critical)
        Return True
okOperation:
        If (String.IsNullOrEmpty(sInfo) AndAlso Not response.DPInstResponse.IsSuccess) OrElse suppressCriticalMsgBox Then GoTo cont
        If response.IsSuccess Then
            Dim sInfo__dpInst As String = Nothing

            ' Drivers copied to the driver store take priority, and the not-copied count is
            ' reported only when none were copied; e.g. counts 0 and 3 give the "not copied to
            ' driver store" text for 3.
            Dim driverCount As Integer = response.DPInstResponse.InstalledDriverCount_AndCopiedToDIFxDriverStore
            Dim driverCountNT As Integer = response.DPInstResponse.InstalledDriverCount_ButNotCopiedToDIFxDriverStore
            If driverCount > 0 Then
                sInfo__dpInst = String.Format("{0} driver(s) successfully installed", driverCount)
            ElseIf driverCountNT > 0 Then
                sInfo__dpInst = String.Format("{0} driver(s) successfully installed, but was/were not copied to driver store", driverCountNT)
            End If

            If String.IsNullOrEmpty(sInfo) Then
                sInfo = sInfo__dpInst
            Else
                sInfo = String.Format("{0}{1}{2}", sInfo, vbNewLine, sInfo__dpInst)
            End If
        End If

        If String.IsNullOrEmpty(sInfo) Then GoTo cont
        ShowMessage(sender, sInfo, MsgBoxStyle.Information)
        Return True
cont:
        Return False
    End Function
#End Region
    Public Overrides ReadOnly Property Type() As ExeWrapperType
        Get
            Return ExeWrapperType.DPInst
        End Get
    End Property
    Protected Overrides ReadOnly Property AppPath As String
        Get
            Select Case DALDATOR.Core.Common.DeviceManager.Properties.DeviceManger.Bit
                Case OperationSystemBitType.x86
                    Return _DPInstPath_x86
                Case OperationSystemBitType.x64
                    Return _DPInstPath_x64_AMD
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
    Public Overrides ReadOnly Property CommandFormattedLine(ByVal cmd As Integer) As String
        Get
            ' The integer is converted to ExeDPInstCommand and checked with IsSupported before a
            ' template is chosen.
            Dim dpInstCommand As ExeDPInstCommand = cmd
            If Not IsSupported(dpInstCommand) Then
                Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ThrowCommandNotSupported(Me, dpInstCommand.ToString)
            End If
            Select Case dpInstCommand
                Case ExeDPInstCommand.Remove
                    Return "/U {0} /S"
                Case ExeDPInstCommand.Install
                    ' The install path is quoted so that a folder name with spaces stays one
                    ' argument, while the uninstall argument is inserted bare.
                    Return "/PATH ""{0}"" /SW"
                Case Else
                    Return DALDATOR.Core.Common.DeviceManager.Functions.DeviceManger.ThrowCommandNotSupported(Me, dpInstCommand.ToString)
            End Select
        End Get
    End Property
End Class
End Namespace
