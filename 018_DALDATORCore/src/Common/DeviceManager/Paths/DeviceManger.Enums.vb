' File paths of helper programs, built from the current directory when the module is first used,
' so a later change of directory does not move them. The constructor then points iccapture_app
' into the 32-bit or 64-bit program folder. On XP or Vista it also swaps the 2.4 setup and
' application names for 2.2.
Namespace Common.DeviceManager.Paths

    Public Module DeviceManger


        Public Apps As String = Classes.DirectoryEx.CcDir(CurDir) & "usb drivers\Apps"
        Public HTerm As String = Classes.DirectoryEx.CcDir(Apps) & "HTerm.exe"
        Public iccapture_setup_EN As String = Classes.DirectoryEx.CcDir(Apps) & "setup_iccapture_2.4_en_us.exe"
        Public iccapture_setup_DE As String = Classes.DirectoryEx.CcDir(Apps) & "setup_iccapture_2.4_de_DE.exe"
        Public iccapture_app As String


        ''' <summary>
        ''' Field initialisers run before this body, so the setup paths already exist when the
        ''' Replace calls below run.
        ''' </summary>
        Sub New()
            Dim s As String
            s = "The Imaging Source Europe GmbH\IC Capture 2.4\IC Capture.exe"
            Select Case Properties.DeviceManger.Bit
                Case Enums.OperationSystemBitType.x86 : iccapture_app = Classes.DirectoryEx.CcDir(Environment.GetEnvironmentVariable("ProgramFiles")) & s
                Case Enums.OperationSystemBitType.x64 : iccapture_app = Classes.DirectoryEx.CcDir(Environment.GetEnvironmentVariable("ProgramFiles(x86)")) & s
            End Select

            Select Case Properties.DeviceManger.OP
                Case Enums.OperationSystemType.WinXP, Enums.OperationSystemType.Vista
                    ' Replace matches the exact file names from the initialisers above. If those
                    ' names change, these lines silently do nothing.
                    iccapture_setup_EN = iccapture_setup_EN.Replace("setup_iccapture_2.4_en_us.exe", "setup_iccapture_2.2_en_us.exe")
                    iccapture_setup_DE = iccapture_setup_DE.Replace("setup_iccapture_2.4_de_DE.exe", "setup_iccapture_2.2_de_DE.exe")
                    iccapture_app = iccapture_app.Replace("IC Capture 2.4\IC Capture.exe", "IC Capture 2.2\IC Capture.exe")
            End Select

        End Sub

    End Module

End Namespace
