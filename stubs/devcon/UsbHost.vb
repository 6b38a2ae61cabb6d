' Stand-in for the Windows Plug and Play host that devcon.exe and DPInst.exe act on: the device
' instances are the keys under HKLM\SYSTEM\CurrentControlSet\Enum (Mono's file-backed registry,
' written by whoever plugs a device in), a driver is bound through the device's Driver value and
' its Control\Class\{guid}\NNNN key, and installed .inf files are oemN.inf files in %windir%\INF.
Namespace DevconStandIn
    Public Module UsbHost

        Public Const EnumKey As String = "SYSTEM\CurrentControlSet\Enum"
        Public Const ClassKey As String = "SYSTEM\CurrentControlSet\Control\Class"
        ''' <summary>Devices removed by devcon that are still attached; a rescan finds them again.</summary>
        Public Const RemovedKey As String = "SOFTWARE\DALDATOR stand-in\devcon\removed"
        Private ReadOnly HardwareValues As String() = {"DeviceDesc", "HardwareID", "Mfg", "FriendlyName"}

        ''' <summary>
        ''' The INF folder as 018 names it (%windir%\INF). 018 lists it as a folder and checks a
        ''' driver's file as folder &amp; "\" &amp; name; on Windows both are one file, on Linux two
        ''' names, so an installed .inf is written under both.
        ''' </summary>
        Public ReadOnly Property InfDir As String
            Get
                Return Environment.GetEnvironmentVariable("windir") & "\INF"
            End Get
        End Property

        Public Function InfPathNames(name As String) As String()
            Return {IO.Path.Combine(InfDir, name), InfDir & "\" & name}
        End Function

        ''' <summary>Every device instance id (e.g. USB\VID_067B&amp;PID_2303\5&amp;1), from the Enum keys.</summary>
        Public Function Devices() As List(Of String)
            Dim list As New List(Of String)
            Using root = Registry.LocalMachine.OpenSubKey(EnumKey)
                If root Is Nothing Then Return list
                For Each enumerator In root.GetSubKeyNames
                    Using e = root.OpenSubKey(enumerator)
                        For Each device In e.GetSubKeyNames
                            Using d = e.OpenSubKey(device)
                                For Each instance In d.GetSubKeyNames
                                    list.Add(String.Join("\", enumerator, device, instance))
                                Next
                            End Using
                        Next
                    End Using
                Next
            End Using
            Return list
        End Function

        ''' <summary>The hardware ids a device reports: its HardwareID value, else its enumerator\device part.</summary>
        Public Function HardwareIds(id As String) As String()
            Using key = Registry.LocalMachine.OpenSubKey(EnumKey & "\" & id)
                Dim value = key.GetValue("HardwareID")
                If TypeOf value Is String() Then Return DirectCast(value, String())
                If TypeOf value Is String Then Return {CStr(value)}
                Return {id.Substring(0, id.LastIndexOf("\"c))}
            End Using
        End Function

        ''' <summary>
        ''' Devices selected by "@instance id" or by a hardware id that may hold * wildcards. Mono
        ''' passes a started program's arguments by shell rules, which drop a backslash outside
        ''' quotes (@USB\VID_0403&amp;PID_6001\FT1 arrives as @USBVID_0403&amp;PID_6001FT1), so ids are
        ''' compared without backslashes.
        ''' </summary>
        Public Function Match(selector As String) As List(Of String)
            Dim plain As Func(Of String, String) = Function(s) s.Replace("\", "").ToUpper
            If selector.StartsWith("@") Then
                Return Devices.Where(Function(d) plain(d) = plain(selector.Substring(1))).ToList
            End If
            Return Devices.Where(Function(d) HardwareIds(d).Any(Function(h) plain(h) Like plain(selector))).ToList
        End Function

        Public Function OpenDevice(id As String, writable As Boolean) As RegistryKey
            Return Registry.LocalMachine.OpenSubKey(EnumKey & "\" & id, writable)
        End Function

        Public Function GetString(key As RegistryKey, name As String) As String
            Dim value = key.GetValue(name)
            If value Is Nothing Then Return Nothing
            Return CStr(value)
        End Function

        ''' <summary>The driver a device is bound to runs when its class key exists and its .inf is installed.</summary>
        Public Function DriverRunning(id As String) As Boolean
            Using device = OpenDevice(id, False)
                Dim driver = GetString(device, "Driver")
                If String.IsNullOrEmpty(driver) Then Return False
                Using cls = Registry.LocalMachine.OpenSubKey(ClassKey & "\" & driver)
                    If cls Is Nothing Then Return False
                    Return IO.File.Exists(IO.Path.Combine(InfDir, GetString(cls, "InfPath")))
                End Using
            End Using
        End Function

        Public Function Disabled(id As String) As Boolean
            Using device = OpenDevice(id, False)
                Return (CInt(If(device.GetValue("ConfigFlags"), 0)) And 1) = 1
            End Using
        End Function

        ''' <summary>Removes a device: its driver binding and its key; the hardware keeps its own values for a rescan.</summary>
        Public Sub Remove(id As String)
            Using device = OpenDevice(id, False), removed = Registry.LocalMachine.CreateSubKey(RemovedKey & "\" & id.Replace("\", "#"))
                For Each name In HardwareValues
                    Dim value = device.GetValue(name)
                    If value IsNot Nothing Then removed.SetValue(name, value)
                Next
            End Using
            Unbind(id)
            Registry.LocalMachine.DeleteSubKeyTree(EnumKey & "\" & id, False)
        End Sub

        ''' <summary>Finds removed devices that are still attached and enumerates them again (no driver bound).</summary>
        Public Function Rescan() As Integer
            Using removed = Registry.LocalMachine.OpenSubKey(RemovedKey)
                If removed Is Nothing Then Return 0
                Dim names = removed.GetSubKeyNames
                For Each name In names
                    Using source = removed.OpenSubKey(name), device = Registry.LocalMachine.CreateSubKey(EnumKey & "\" & name.Replace("#", "\"))
                        For Each value In source.GetValueNames
                            device.SetValue(value, source.GetValue(value))
                        Next
                    End Using
                Next
                Registry.LocalMachine.DeleteSubKeyTree(RemovedKey, False)
                Return names.Length
            End Using
        End Function

        Public Sub Unbind(id As String)
            Using device = OpenDevice(id, True)
                Dim driver = GetString(device, "Driver")
                If String.IsNullOrEmpty(driver) Then Return
                Registry.LocalMachine.DeleteSubKeyTree(ClassKey & "\" & driver, False)
                device.DeleteValue("Driver", False)
            End Using
        End Sub

        ''' <summary>Copies an .inf into the INF folder as oemN.inf (the same content keeps its name); returns the name.</summary>
        Public Function Stage(inf As String) As String
            IO.Directory.CreateDirectory(InfDir)
            Dim content = IO.File.ReadAllBytes(inf)
            Dim n As Integer = 0
            Do
                Dim name = String.Format("oem{0}.inf", n)
                Dim path = IO.Path.Combine(InfDir, name)
                If Not IO.File.Exists(path) OrElse IO.File.ReadAllBytes(path).SequenceEqual(content) Then
                    For Each p In InfPathNames(name)
                        IO.File.WriteAllBytes(p, content)
                    Next
                    Return name
                End If
                n += 1
            Loop
        End Function

        ''' <summary>
        ''' Removes an installed oemN.inf and every driver binding made from it; False if it is not
        ''' installed. Only the file name counts (an unquoted path loses its backslashes, see Match).
        ''' </summary>
        Public Function Unstage(inf As String) As Boolean
            Dim name = IO.Path.GetFileName(inf.Replace("\", "/"))
            If Not IO.File.Exists(IO.Path.Combine(InfDir, name)) Then Return False
            For Each id In Devices()
                Using device = OpenDevice(id, False)
                    Dim driver = GetString(device, "Driver")
                    If String.IsNullOrEmpty(driver) Then Continue For
                    Using cls = Registry.LocalMachine.OpenSubKey(ClassKey & "\" & driver)
                        If cls Is Nothing OrElse Not String.Equals(GetString(cls, "InfPath"), name, StringComparison.OrdinalIgnoreCase) Then Continue For
                    End Using
                End Using
                Unbind(id)
            Next
            For Each p In InfPathNames(name)
                IO.File.Delete(p)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Installs the .inf's driver on a device for one of its hardware ids: the .inf is staged,
        ''' the class key gets the driver's data and the device's Driver value points at it.
        ''' </summary>
        Public Sub Bind(id As String, inf As InfFile, hwid As String)
            Dim oem = Stage(inf.Path)
            Unbind(id)
            Dim driver As String = Nothing
            Using guid = Registry.LocalMachine.CreateSubKey(ClassKey & "\" & inf.ClassGuid)
                Dim n As Integer = 0
                While guid.GetSubKeyNames.Contains(n.ToString("0000"))
                    n += 1
                End While
                driver = inf.ClassGuid & "\" & n.ToString("0000")
                Using cls = guid.CreateSubKey(n.ToString("0000"))
                    cls.SetValue("InfPath", oem)
                    cls.SetValue("InfSection", inf.InstallSection(hwid))
                    cls.SetValue("ProviderName", inf.Provider)
                    cls.SetValue("DriverDate", inf.DriverDate)
                    cls.SetValue("DriverVersion", inf.DriverVersion)
                    cls.SetValue("MatchingDeviceId", hwid.ToLower)
                    cls.SetValue("DriverDesc", inf.Description(hwid))
                End Using
            End Using
            Using device = OpenDevice(id, True)
                device.SetValue("Driver", driver)
                device.SetValue("ClassGUID", inf.ClassGuid)
                device.SetValue("Class", inf.ClassName)
            End Using
        End Sub

    End Module

    ''' <summary>The parts of an .inf file that installing it needs: [Version], [Strings] and the model lines.</summary>
    Public Class InfFile
        Public ReadOnly Path As String
        Private ReadOnly _version As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _strings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Model lines: description, install section, hardware ids.</summary>
        Private ReadOnly _models As New List(Of Tuple(Of String, String, String()))

        Public Sub New(path As String)
            Me.Path = path
            Dim section As String = ""
            For Each raw In IO.File.ReadAllLines(path)
                Dim line = raw.Split(";"c)(0).Trim
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then section = line.Trim("["c, "]"c) : Continue For
                Dim eq = line.IndexOf("="c)
                If eq < 0 Then Continue For
                Dim name = line.Substring(0, eq).Trim, value = line.Substring(eq + 1).Trim
                If section.Equals("Version", StringComparison.OrdinalIgnoreCase) Then
                    _version(name) = value
                ElseIf section.Equals("Strings", StringComparison.OrdinalIgnoreCase) Then
                    _strings(name) = value.Trim(""""c)
                ElseIf value.Contains(",") Then
                    Dim parts = value.Split(","c).Select(Function(p) p.Trim).ToArray
                    _models.Add(Tuple.Create(name, parts(0), parts.Skip(1).ToArray))
                End If
            Next
        End Sub

        Private Function resolve(s As String) As String
            If s IsNot Nothing AndAlso s.StartsWith("%") AndAlso s.EndsWith("%") AndAlso _strings.ContainsKey(s.Trim("%"c)) Then Return _strings(s.Trim("%"c))
            Return s
        End Function

        Private Function version(name As String) As String
            Return If(_version.ContainsKey(name), resolve(_version(name)), "")
        End Function

        Public ReadOnly Property ClassGuid As String
            Get
                Return version("ClassGuid")
            End Get
        End Property

        Public ReadOnly Property ClassName As String
            Get
                Return version("Class")
            End Get
        End Property

        Public ReadOnly Property Provider As String
            Get
                Return version("Provider")
            End Get
        End Property

        ''' <summary>DriverVer's date as Windows stores it (M-D-YYYY).</summary>
        Public ReadOnly Property DriverDate As String
            Get
                Return version("DriverVer").Split(","c)(0).Trim.Replace("/", "-")
            End Get
        End Property

        Public ReadOnly Property DriverVersion As String
            Get
                Dim parts = version("DriverVer").Split(","c)
                Return If(parts.Length > 1, parts(1).Trim, "")
            End Get
        End Property

        Private Function model(hwid As String) As Tuple(Of String, String, String())
            Return _models.FirstOrDefault(Function(m) m.Item3.Any(Function(h) h.Equals(hwid, StringComparison.OrdinalIgnoreCase)))
        End Function

        Public Function Supports(hwid As String) As Boolean
            Return model(hwid) IsNot Nothing
        End Function

        Public Function InstallSection(hwid As String) As String
            Return model(hwid).Item2
        End Function

        Public Function Description(hwid As String) As String
            Return resolve(model(hwid).Item1)
        End Function
    End Class
End Namespace
