' Stand-in for DPInst.exe: "/PATH <folder> /SW" installs every .inf of the folder (staged as
' oemN.inf in %windir%\INF and bound to the attached devices it lists), "/U <inf> /S" uninstalls an
' installed .inf and its bindings. The exit code is DPInst's: 0xWWXXYYZZ with ZZ the packages
' installed (or removed), XX the packages that failed, bit 31 set on a failure.
Namespace DevconStandIn
    Public Module DPInst

        Public Function Main(args As String()) As Integer
            If args.Length >= 2 AndAlso args(0).Equals("/PATH", StringComparison.OrdinalIgnoreCase) Then
                Return install(args(1))
            ElseIf args.Length >= 2 AndAlso args(0).Equals("/U", StringComparison.OrdinalIgnoreCase) Then
                ' The .inf path is not quoted by the caller: it runs up to the closing switch, the
                ' last argument (a path of this machine starts with "/" too).
                Dim inf = String.Join(" ", args.Skip(1).Take(args.Length - 2))
                If UsbHost.Unstage(inf) Then Return 1
                Return failed(1)
            End If
            Return failed(0)
        End Function

        Private Function install(folder As String) As Integer
            If Not IO.Directory.Exists(folder) Then Return failed(1)
            Dim infs = IO.Directory.GetFiles(folder, "*.inf")
            If infs.Length = 0 Then Return failed(1)
            For Each path In infs
                Dim inf As New InfFile(path)
                UsbHost.Stage(path)
                For Each id In UsbHost.Devices
                    Dim hwid = UsbHost.HardwareIds(id).FirstOrDefault(Function(h) inf.Supports(h))
                    If hwid IsNot Nothing Then UsbHost.Bind(id, inf, hwid)
                Next
            Next
            Return infs.Length
        End Function

        Private Function failed(count As Integer) As Integer
            Return &H80000000 Or (count << 16)
        End Function

    End Module
End Namespace
