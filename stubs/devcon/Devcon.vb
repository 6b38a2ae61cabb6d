' Stand-in for devcon.exe: the commands 018's ExeDevconWrapper sends (help, status, hwids, rescan,
' enable, disable, restart, remove, update), done on the devices of UsbHost and answered in
' devcon's words. Exit codes as devcon's: 0 success, 2 failure, 3 syntax error (1, "reboot
' required", never happens here).
Namespace DevconStandIn
    Public Module Devcon

        Private ReadOnly Commands As String() = {"help", "status", "hwids", "rescan", "enable", "disable", "restart", "remove", "update"}

        Public Function Main(args As String()) As Integer
            ' Answers end their lines as on Windows (018 splits them on vbCr).
            Console.Out.NewLine = vbCrLf
            If args.Length = 0 Then Return 3
            Select Case args(0).ToLower
                Case "help"
                    Console.WriteLine("Device Console Help:")
                    Console.WriteLine("devcon.exe [-r] [-m:\\<machine>] <command> [<arg>...]")
                    For Each c In Commands
                        Console.WriteLine(c)
                    Next
                    Return 0
                Case "rescan"
                    Console.WriteLine("Scanning for new hardware.")
                    ' Only devices removed earlier through remove come back, unlike devcon.exe,
                    ' where Plug and Play scans the hardware anew.
                    UsbHost.Rescan()
                    Console.WriteLine("Scanning completed.")
                    Return 0
                Case "update"
                    If args.Length < 3 Then Return 3
                    Return update(args(1), args(2))
                Case "status", "hwids", "enable", "disable", "restart", "remove"
                    If args.Length < 2 Then Return 3
                    Return onDevices(args(0).ToLower, args(1))
                Case Else
                    Return 3
            End Select
        End Function

        Private Function onDevices(command As String, selector As String) As Integer
            Dim devices = UsbHost.Match(selector)
            If devices.Count = 0 Then
                Console.WriteLine("No matching devices found.")
                Return 0
            End If
            For Each id In devices
                Select Case command
                    Case "status"
                        Console.WriteLine(id)
                        Using key = UsbHost.OpenDevice(id, False)
                            Console.WriteLine("    Name: " & UsbHost.GetString(key, "DeviceDesc"))
                        End Using
                        If UsbHost.Disabled(id) Then
                            Console.WriteLine("    Device is disabled.")
                        ElseIf UsbHost.DriverRunning(id) Then
                            Console.WriteLine("    Driver is running.")
                        Else
                            Console.WriteLine("    The device has the following problem: 28")
                        End If
                    Case "hwids"
                        Console.WriteLine(id)
                        Console.WriteLine("    Hardware IDs:")
                        For Each h In UsbHost.HardwareIds(id)
                            Console.WriteLine("        " & h)
                        Next
                    Case "enable", "disable"
                        Using key = UsbHost.OpenDevice(id, True)
                            Dim flags = CInt(If(key.GetValue("ConfigFlags"), 0))
                            key.SetValue("ConfigFlags", If(command = "disable", flags Or 1, flags And Not 1), RegistryValueKind.DWord)
                        End Using
                        Console.WriteLine("{0}: {1}", id, If(command = "disable", "Disabled", "Enabled"))
                    Case "restart"
                        ' Only the message is written, and the device is left as it is, unlike
                        ' devcon.exe, which stops and starts the device.
                        Console.WriteLine("{0}: Restarted", id)
                    Case "remove"
                        UsbHost.Remove(id)
                        Console.WriteLine("{0}: Removed", id)
                End Select
            Next
            Select Case command
                Case "status", "hwids" : Console.WriteLine("{0} matching device(s) found.", devices.Count)
                Case "remove" : Console.WriteLine("{0} device(s) were removed.", devices.Count)
                Case Else : Console.WriteLine("{0} device(s) {1}d.", devices.Count, If(command = "restart", "restarted", command & "d"))
            End Select
            Return 0
        End Function

        ''' <summary>
        ''' Installs the .inf's driver on every device with the hardware id, as Windows matches it:
        ''' by the first of the device's ids that the .inf lists; fails when no such device is there.
        ''' </summary>
        Private Function update(inf As String, hwid As String) As Integer
            Console.WriteLine("Updating drivers for {0} from {1}.", hwid, inf)
            If Not IO.File.Exists(inf) Then Return fail()
            Dim file As New InfFile(inf)
            Dim devices = UsbHost.Devices.Where(Function(d) UsbHost.HardwareIds(d).Any(Function(h) h.Equals(hwid, StringComparison.OrdinalIgnoreCase)) AndAlso UsbHost.HardwareIds(d).Any(AddressOf file.Supports)).ToList
            If devices.Count = 0 Then Return fail()
            For Each id In devices
                UsbHost.Bind(id, file, UsbHost.HardwareIds(id).First(AddressOf file.Supports))
            Next
            Console.WriteLine("Drivers installed successfully.")
            Return 0
        End Function

        Private Function fail() As Integer
            Console.WriteLine("devcon.exe failed.")
            Return 2
        End Function

    End Module
End Namespace
