Imports Microsoft.Win32

Namespace Classes
''' <summary>
''' Helpers for file-type associations under HKEY_CLASSES_ROOT and for reading and writing keys
''' under HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER.
''' </summary>
Public Class RegistryEx

#Region "Datei RootAccess Einträge"

    ''' <summary>
    ''' Shell call used by RefreshScreen so Explorer reloads associations after they change.
    ''' </summary>
    Declare Sub SHChangeNotify Lib "shell32.dll" Alias "SHChangeNotify" _
    (ByVal wEventId As Integer, ByVal uFlags As Integer, _
    ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)

    ''' <summary>
    ''' Create Explorer (root) reference File Attachtype to a application with icon 
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <param name="vStartAppPath">absulut path to the application which will starting automatically</param>
    ''' <param name="vFileIconPath">icon for the file attachtype</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFileROOT(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String, ByVal vFileIconPath As String)
        ' The extension key points to a key named after vDescription, and the command and icon
        ' keys sit under that key. A missing icon file throws in CreateFileRootIcon, so
        ' RefreshScreen is then not reached.
        RegistryEx.CreateFileRootDescription(vFileExtention, vDescription)
        RegistryEx.CreateFileRootStartApp(vFileExtention, vDescription, vStartAppPath)
        RegistryEx.CreateFileRootIcon(vFileExtention, vDescription, vFileIconPath)
        RegistryEx.RefreshScreen()
    End Sub

    ''' <summary>
    ''' Create Explorer (root) reference to a file attachtype
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFileRootDescription(ByVal vFileExtention As String, ByVal vDescription As String)
        ' Empty input exits silently here. CreateFileRootIcon throws instead.
        If String.IsNullOrEmpty(vFileExtention) Then Exit Sub
        If String.IsNullOrEmpty(vDescription) Then Exit Sub

        Dim MyHKey_Classes_Root As Microsoft.Win32.RegistryKey
        ' Writing under HKEY_CLASSES_ROOT normally needs administrator rights, and CreateSubKey
        ' throws otherwise.
        MyHKey_Classes_Root = My.Computer.Registry.ClassesRoot.CreateSubKey(vFileExtention)

        'add first path
        MyHKey_Classes_Root.SetValue("", vDescription)
        MyHKey_Classes_Root.Close()

        'add second file extention
        MyHKey_Classes_Root = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription)
        ' The key named vDescription is also the parent of shell\open\command and DefaultIcon.
        MyHKey_Classes_Root.SetValue("", vDescription)
        MyHKey_Classes_Root.Close()
    End Sub

    ''' <summary>
    ''' Create Explorer (root) starting application for a file attachtype
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <param name="vStartAppPath">absulut path to the application which will starting automatically</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFileRootStartApp(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String)
        If String.IsNullOrEmpty(vFileExtention) Then Exit Sub
        If String.IsNullOrEmpty(vDescription) Then Exit Sub
        If String.IsNullOrEmpty(vStartAppPath) Then Exit Sub

        Dim MyHKey_Classes_Root As Microsoft.Win32.RegistryKey

        'add starting application
        MyHKey_Classes_Root = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription + "\shell\open\command")
        ' The clicked file arrives as %1, quoted so that a path with spaces stays one argument,
        ' e.g. app.exe "C:\My Files\a.ext".
        MyHKey_Classes_Root.SetValue("", Chr(34) & vStartAppPath & Chr(34) & " " & Chr(34) & "%1" & Chr(34))
        MyHKey_Classes_Root.Close()
    End Sub

    ''' <summary>
    ''' Create root icon for a file attachtype
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <param name="vFileIconPath">icon for the file attachtype</param>
    ''' <remarks></remarks>
    Public Shared Sub CreateFileRootIcon(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vFileIconPath As String)
        ' Unlike the other Create methods, this one throws on bad input, including when the icon
        ' file does not exist.
        If String.IsNullOrEmpty(vFileExtention) Then Throw New ExNullParamException("vFileExtention")
        If String.IsNullOrEmpty(vDescription) Then Throw New ExNullParamException("vDescription")
        If Not System.IO.File.Exists(vFileIconPath) Then Throw New System.IO.FileNotFoundException(New System.IO.FileNotFoundException().Message & " " & vFileIconPath)

        Dim MyHKey_Classes_Root As Microsoft.Win32.RegistryKey

        'add root icon
        MyHKey_Classes_Root = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription + "\" + "DefaultIcon")
        MyHKey_Classes_Root.SetValue("", Chr(34) & vFileIconPath & Chr(34))
        MyHKey_Classes_Root.Close()
        MyHKey_Classes_Root = Nothing
    End Sub

    ''' <summary>
    ''' Delete explorer (root) reference of a file attachtype
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <param name="vStartAppPath">absulut path to the application which will starting automatically</param>
    ''' <param name="vFileIconPath">icon for thefile attachtype</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFileROOT(ByVal vFileExtention As String, ByVal vDescription As String, ByVal vStartAppPath As String, ByVal vFileIconPath As String)
        ' DeleteFileRootDescription already removes the whole vDescription tree, so the next two
        ' deletes usually find nothing and their errors are swallowed.
        RegistryEx.DeleteFileRootDescription(vFileExtention, vDescription)
        RegistryEx.DeleteFileRootStartApp(vDescription)
        RegistryEx.DeleteFileRootIcon(vDescription)
        RegistryEx.RefreshScreen()
    End Sub

    ''' <summary>
    ''' Delete explorer (root) reference of a file attachtype
    ''' </summary>
    ''' <param name="vFileExtention">file attachtype</param>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFileRootDescription(ByVal vFileExtention As String, ByVal vDescription As String)
        'delete file attachtype
        Try
            ' DeleteSubKeyTree throws when the key is missing. The empty Catch makes deleting a
            ' missing association a no-op.
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vFileExtention)
        Catch ex As Exception
        End Try

        'delete file reference
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delete explorer (root) start application of a file attachtype
    ''' </summary>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFileRootStartApp(ByVal vDescription As String)
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription + "\shell\open\command")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Delete explorer (root) icon of a file attachtype
    ''' </summary>
    ''' <param name="vDescription">description of file attachtype in root</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteFileRootIcon(ByVal vDescription As String)
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription + "\" + "DefaultIcon")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Update the explorer root file information
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub RefreshScreen()
        ' 0x8000000 is SHCNE_ASSOCCHANGED. It tells the shell that file associations changed, so
        ' icons and open commands refresh without a logoff.
        SHChangeNotify(&H8000000, 0, 0, 0)
    End Sub

#End Region

#Region "values"
    ''' <summary>
    ''' check existing of a registry key/value
    ''' </summary>
    ''' <param name="hkey">absolute path to key</param>
    ''' <returns></returns>
    Public Shared Function Exists(ByVal hkey As String) As Boolean
        If String.IsNullOrEmpty(hkey) Then Return False

        ' GetSubReg hands back an open key, and Using closes it again.
        Using key As RegistryKey = GetSubReg(hkey)
            If key Is Nothing Then Return False
            Return True
        End Using
    End Function

    ''' <summary>
    ''' open a registry subkey
    ''' </summary>
    ''' <param name="hkey">path name</param>
    ''' <param name="writable">TRUE=write, FALSE=read</param>
    ''' <returns></returns>
    Public Shared Function OpenSubKey(ByVal hkey As String, ByVal writable As Boolean) As RegistryKey
        Dim cHKEY_LOCAL_MACHINE As String = "HKEY_LOCAL_MACHINE"
        Dim cHKEY_CURRENT_USER As String = "HKEY_CURRENT_USER"

        ' Only paths naming HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER are opened, and any other hive
        ' returns Nothing. A Nothing hkey throws here. Example: "HKEY_CURRENT_USER\Software\X"
        ' opens "Software\X" under CurrentUser.
        If (hkey.Contains(cHKEY_LOCAL_MACHINE)) OrElse (hkey.Contains(cHKEY_LOCAL_MACHINE.ToLower)) Then
            hkey = hkey.Replace(cHKEY_LOCAL_MACHINE + "\", String.Empty).Replace((cHKEY_LOCAL_MACHINE + "\").ToLower, String.Empty)
            Return My.Computer.Registry.LocalMachine.OpenSubKey(hkey, writable)

        ElseIf (hkey.Contains(cHKEY_CURRENT_USER)) OrElse (hkey.Contains(cHKEY_CURRENT_USER.ToLower)) Then
            hkey = hkey.Replace(cHKEY_CURRENT_USER + "\", String.Empty).Replace((cHKEY_CURRENT_USER + "\").ToLower, String.Empty)
            Return My.Computer.Registry.CurrentUser.OpenSubKey(hkey, writable)

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' get the name of sub register
    ''' </summary>
    ''' <param name="path">path to the key</param>
    ''' <returns></returns>
    Public Shared Function GetSubRegNames(ByVal path As String) As String()
        ' The getter returns Nothing for a missing key or on any error. Resizing turns that into
        ' an empty array, so callers always get an array.
        Dim KeyNames As String() = CType(Registry(path, WORK.SubKeyNames), String())
        If KeyNames Is Nothing Then System.Array.Resize(KeyNames, 0)
        Return KeyNames
    End Function

    ''' <summary>
    ''' get the string value from a register
    ''' </summary>
    ''' <param name="path">path to the key</param>
    ''' <param name="valueName">name of the value</param>
    ''' <returns></returns>
    Public Shared Function GetValue(ByVal path As String, ByVal valueName As String) As String
        ' Nothing when the key or the value is missing.
        Dim retVal As String = CType(Registry(path, WORK.Value, valueName), String)
        Return retVal
    End Function

    ''' <summary>
    ''' write a registry value
    ''' </summary>
    ''' <param name="path">path to registry subkey</param>
    ''' <param name="valueName">value name</param>
    ''' <param name="newValue">new value</param>
    ''' <param name="valueKind">value type</param>
    ''' <remarks>register may not exist or existing key will be replaced</remarks>
    Public Shared Sub SetValue(ByVal path As String, ByVal valueName As String, ByVal newValue As Object, Optional ByVal valueKind As RegistryValueKind = RegistryValueKind.DWord)
        ' The key is only opened, not created. A missing key drops the value silently, and write
        ' errors are swallowed. With the default DWord kind, newValue must be a 32-bit integer.
        Registry(path, WORK.Value, valueName, valueKind) = newValue
    End Sub

    ''' <summary>
    ''' get the object from a register
    ''' </summary>
    ''' <param name="path">path to the key</param>
    ''' <returns></returns>
    Public Shared Function GetSubReg(ByVal path As String) As RegistryKey
        ' The returned key stays open. The caller owns it and must close it.
        Dim retVal As RegistryKey = CType(Registry(path, WORK.SubReg), RegistryKey)
        Return retVal
    End Function

    ''' <summary>
    ''' getting values from registry and setting values into registry
    ''' </summary>
    ''' <param name="hkey">path name</param>
    ''' <param name="returnRes">to return type</param>
    ''' <param name="valueName">value identification name</param>
    ''' <param name="valueKind">value type</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Property Registry(ByVal hkey As String, _
                                     Optional ByVal returnRes As WORK = WORK.None, _
                                     Optional ByVal valueName As String = Nothing, _
                                     Optional ByVal valueKind As RegistryValueKind = RegistryValueKind.DWord) As Object
        Get
            ' The Value and SubKeyNames cases close the key before returning. SubReg returns it
            ' still open.
            Dim reg As RegistryKey = OpenSubKey(hkey, False)
            Try
                ' Falls through to Return Nothing below.
                If reg Is Nothing Then Exit Try

                Select Case returnRes
                    Case WORK.Value
                        Dim v As String = CType(reg.GetValue(valueName), String)
                        reg.Close()
                        reg = Nothing
                        Return v

                    Case WORK.SubKeyNames
                        Dim v As String() = reg.GetSubKeyNames
                        reg.Close()
                        reg = Nothing
                        Return v

                    Case WORK.SubReg
                        Return reg
                End Select
            Catch ex As Exception
            End Try

            If reg IsNot Nothing Then reg.Close()
            Return Nothing
        End Get

        Set(ByVal Value As Object)
            ' Opened writable, which throws if the process lacks write access to that key.
            Dim reg As RegistryKey = OpenSubKey(hkey, True)
            If reg IsNot Nothing Then
                Try
                    reg.SetValue(valueName, Value, valueKind)
                Catch ex As Exception
                End Try

                reg.Close()
                reg = Nothing
            Else
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Selects what the Registry getter returns. None always yields Nothing.
    ''' </summary>
    Private Enum WORK
        None
        Value
        SubKeyNames
        SubReg
    End Enum

End Class
End Namespace
