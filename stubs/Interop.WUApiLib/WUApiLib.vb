' Stand-in for the Windows Update Agent COM interop (Interop.WUApiLib): the two classes the USB device
' manager (018 DeviceManger.Properties) asks, answered from this machine's own package system.
Namespace WUApiLib

    ''' <summary>
    ''' IsBusy: an installer (dpkg/apt) is running on this machine.
    ''' </summary>
    Public Class UpdateInstallerClass
        Public ReadOnly Property IsBusy As Boolean
            Get
                For Each p In Diagnostics.Process.GetProcesses
                    Try
                        Select Case p.ProcessName
                            Case "dpkg", "apt", "apt-get", "unattended-upgrade" : Return True
                        End Select
                    Catch
                    End Try
                Next
                Return False
            End Get
        End Property
    End Class

    ''' <summary>
    ''' RebootRequired: the package system asked for a restart (/var/run/reboot-required).
    ''' </summary>
    Public Class SystemInformationClass
        Public Shared RebootRequiredFile As String = "/var/run/reboot-required"
        Public ReadOnly Property RebootRequired As Boolean
            Get
                Return IO.File.Exists(RebootRequiredFile)
            End Get
        End Property
    End Class

End Namespace
