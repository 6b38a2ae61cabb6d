' Registry key paths for the device manager, mostly constants under the USB enumeration, device
' class and service branches of HKEY_LOCAL_MACHINE. Entries that hold {0} and {1} are format
' templates to be filled with String.Format. The module constructor picks the uninstall key of the
' capture application from the operating system type and bitness in Properties.DeviceManger, so
' that module is initialised first. Constants are inlined at compile time and never run the
' constructor; only reading a non-constant field does.
Imports Microsoft.VisualBasic.CallType

Namespace Common.DeviceManager.HKey

    Public Module DeviceManger

        'HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_199E&PID_8002&MI_00
        Public Const HKey_USB As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB"
        Public Const HKey_DriverInfo As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Class\{0}"
        'HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Class\{4D36E978-E325-11CE-BFC1-08002BE10318}
        Public Const HKey_Service As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\{0}"
        Public Const HKey_ServiceEnum As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\{0}\Enum"
        Public Const HKey_USB_M00 As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_199E&PID_8002&MI_00"
        Public Const HKey_USB_M01 As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_199E&PID_8002&MI_01"

        ''' <summary>
        ''' These are variables, not constants. Each settings path is built from its port path once,
        ''' when the module initialises, so reassigning a port path later leaves the matching
        ''' settings path unchanged.
        ''' </summary>
        Public HKey_USB_FTDIPORT__pos1 As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_0403+PID_{0}+{1}\0000"
        Public HKey_USB_FTDIPORT_settings__pos1 As String = HKey_USB_FTDIPORT__pos1 & "\Device Parameters"
        ''' <summary>
        ''' This path differs from the first position only by the letter A after the {1}
        ''' placeholder.
        ''' </summary>
        Public HKey_USB_FTDIPORT__pos2 As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\FTDIBUS\VID_0403+PID_{0}+{1}A\0000"
        Public HKey_USB_FTDIPORT_settings__pos2 As String = HKey_USB_FTDIPORT__pos2 & "\Device Parameters"
        'HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Class\{4d36e978-e325-11ce-bfc1-08002be10318}\00XY

        'HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_067B&PID_2303\???\Device Parameters
        Public Const HKey_USB_ProlificPort As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_067B&PID_{0}\{1}"
        Public Const HKey_USB_ProlificDeviceParameters As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Enum\USB\VID_067B&PID_{0}\{1}\Device Parameters"

        Public HKey_iccapture_installedFlag As String

        Sub New()

            ' Windows XP and Vista get the uninstall key ending 22_is1, and every other system
            ' type gets the one ending 24_is1.
            Select Case Properties.DeviceManger.OP
                Case Enums.OperationSystemType.WinXP, Enums.OperationSystemType.Vista
                    ' On x64 the key lies under WOW6432Node, the registry view for 32-bit
                    ' programs. A bitness other than x86 or x64 leaves the field Nothing.
                    Select Case Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86
                            HKey_iccapture_installedFlag = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\ICCapture22_is1"
                        Case Enums.OperationSystemBitType.x64
                            HKey_iccapture_installedFlag = "HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\ICCapture22_is1"
                    End Select
                Case Else
                    Select Case Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86
                            HKey_iccapture_installedFlag = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\ICCapture24_is1"
                        Case Enums.OperationSystemBitType.x64
                            HKey_iccapture_installedFlag = "HKEY_LOCAL_MACHINE\SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\ICCapture24_is1"
                    End Select

            End Select

        End Sub

    End Module

End Namespace
