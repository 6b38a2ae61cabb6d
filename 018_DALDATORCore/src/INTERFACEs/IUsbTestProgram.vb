' Describes a test application tied to one USB device: its install path, setup files per language
' and silent-install argument, whether it is installed or shown, and calls that check the
' connection and open it.
Namespace INTERFACEs
    Public Interface IUsbTestProgram

        Sub CheckConnection()
        Sub ShowDialog()

        ReadOnly Property Setup_en_EN As String
        ReadOnly Property Setup_de_DE As String

        ReadOnly Property AppPath As String
        ReadOnly Property AppInstalled As Boolean
        ReadOnly Property AppInstallSilentArg As String
        ReadOnly Property AppName As String
        ReadOnly Property AppShown As Boolean

        ReadOnly Property USB As IUSB
        ReadOnly Property DeviceManager As IDeviceManager

    End Interface
End Namespace
