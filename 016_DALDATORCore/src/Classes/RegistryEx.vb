' Registers and removes file-type associations under HKEY_CLASSES_ROOT, and reads or writes values
' under the local machine and current user hives by full path. Create and delete run their steps
' in order: extension and description keys, then the open command, then the icon. Both finish by
' notifying the shell. Path-based access goes through one shared Registry property. It opens the
' key from the path string and performs the requested action. It closes the key except when the
' key itself is handed back to the caller.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Namespace Classes
Public Class RegistryEx
    ''' <summary>
    ''' Windows shell call, used by RefreshScreen to announce that associations changed.
    ''' </summary>
    <DllImport("shell32.dll")> _
    Public Shared Sub SHChangeNotify(ByVal wEventId As Integer, ByVal uFlags As Integer, _
    ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)
    End Sub

    ''' <summary>
    ''' The description doubles as the name of the program key, so the same string ties the
    ''' extension, the open command and the icon together. If the icon step throws because the icon
    ''' file is not found, the screen refresh does not run.
    ''' </summary>
    Public Shared Sub CreateFileROOT(vFileExtention As String, vDescription As String, vStartAppPath As String, vFileIconPath As String)
        CreateFileRootDescription(vFileExtention, vDescription)
        CreateFileRootStartApp(vFileExtention, vDescription, vStartAppPath)
        CreateFileRootIcon(vFileExtention, vDescription, vFileIconPath)
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' An empty extension or description makes the method return without writing anything.
    ''' Otherwise it writes two keys: the extension key's default value names the description, and a
    ''' key named after the description gets the description as its default value.
    ''' </summary>
    Public Shared Sub CreateFileRootDescription(vFileExtention As String, vDescription As String)
        '' create file extention
        '' for instance: .def
        If String.IsNullOrEmpty(vFileExtention) Then Return
        '' create file description
        '' for instance: Export definition file 
        If String.IsNullOrEmpty(vDescription) Then Return
        Dim vRegistryKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(vFileExtention)
        vRegistryKey.SetValue("", vDescription)
        vRegistryKey.Close()
        vRegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription)
        vRegistryKey.SetValue("", vDescription)
        vRegistryKey.Close()
    End Sub

    ''' <summary>
    ''' Any empty argument ends the call without writing. The command key is created below the
    ''' description key, so it extends the key that CreateFileRootDescription writes.
    ''' </summary>
    Public Shared Sub CreateFileRootStartApp(vFileExtention As String, vDescription As String, vStartAppPath As String)
        '' Create start application, not check for existing file, because it can be a linked file
        '' 1. example: def_auto_file\shell\open\command
        '' 2. example: C:\Windows\notepad.exe "%1"
        If String.IsNullOrEmpty(vFileExtention) Then Return
        If String.IsNullOrEmpty(vDescription) Then Return
        If String.IsNullOrEmpty(vStartAppPath) Then Return

        Dim vRegistryKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription + "\shell\open\command")
        ' The result looks like "C:\Windows\notepad.exe" "%1". The quotes keep paths with spaces as
        ' one argument.
        vRegistryKey.SetValue("", ControlChars.Quote + vStartAppPath + ControlChars.Quote + " " + ControlChars.Quote + "%1" + ControlChars.Quote)
        vRegistryKey.Close()
    End Sub

    ''' <summary>
    ''' Unlike the two previous steps, empty arguments or a missing icon file raise exceptions
    ''' instead of returning quietly.
    ''' </summary>
    Public Shared Sub CreateFileRootIcon(vFileExtention As String, vDescription As String, vFileIconPath As String)
        If String.IsNullOrEmpty(vFileExtention) Then
            Throw New ExNullParamException("vFileExtention")
        End If
        If String.IsNullOrEmpty(vDescription) Then
            Throw New ExNullParamException("vDescription")
        End If
        If Not System.IO.File.Exists(vFileIconPath) Then
            ' The message is a default FileNotFoundException's text with the path appended.
            Throw New System.IO.FileNotFoundException(New System.IO.FileNotFoundException().Message + " " + vFileIconPath)
        End If

        '' Create the icon, example: def_auto_file\DefaultIcon
        Dim vRegistryKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(vDescription + "\DefaultIcon")
        vRegistryKey.SetValue("", ControlChars.Quote + vFileIconPath + ControlChars.Quote)
        vRegistryKey.Close()
        vRegistryKey = Nothing
    End Sub

    ''' <summary>
    ''' Each delete step catches its own failure, so a missing key stops neither the later steps nor
    ''' the screen refresh.
    ''' </summary>
    Public Shared Sub DeleteFileROOT(vFileExtention As String, vDescription As String, vStartAppPath As String, vFileIconPath As String)
        DeleteFileRootDescription(vFileExtention, vDescription)
        DeleteFileRootStartApp(vDescription)
        DeleteFileRootIcon(vDescription)
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Errors from DeleteSubKeyTree, such as a missing key or no write access, are caught and
    ''' dropped, and the second delete still runs.
    ''' </summary>
    Public Shared Sub DeleteFileRootDescription(vFileExtention As String, vDescription As String)
        '' delete file extention
        '' for instance: .def
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vFileExtention)
        Catch ex As Exception
        End Try
        '' delete file description
        '' for instance: Export definition file 
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub DeleteFileRootStartApp(vDescription As String)
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription + "\shell\open\command")
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub DeleteFileRootIcon(vDescription As String)
        '' Delete the icon, example: def_auto_file\DefaultIcon
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(vDescription + "\DefaultIcon")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called after create and delete so the shell picks up the changed associations.
    ''' </summary>
    Public Shared Sub RefreshScreen()
        SHChangeNotify(&H8000000, 0&, 0&, 0&)
    End Sub

    '' registry
    Public Shared Function Exists(hkey As String) As Boolean
        If String.IsNullOrEmpty(hkey) Then Return False

        Using reg As RegistryKey = GetSubReg(hkey)
            Return reg IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Only paths naming HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER, in upper or all-lower case, are
    ''' handled, and any other root returns Nothing. For example, "HKEY_CURRENT_USER\Software\X"
    ''' opens "Software\X" in the current-user hive. A null path throws at Contains.
    ''' </summary>
    Public Shared Function OpenSubKey(hkey As String, writable As Boolean) As RegistryKey
        Dim reg As RegistryKey
        Dim HKEY_LOCAL_MACHINE As String = "HKEY_LOCAL_MACHINE"
        Dim HKEY_CURRENT_USER As String = "HKEY_CURRENT_USER"

        ' The hive name is matched anywhere in the string, and only the name followed by a
        ' backslash is stripped. Mixed case such as "Hkey_Local_Machine" is not matched.
        If hkey.Contains(HKEY_LOCAL_MACHINE) OrElse hkey.Contains(HKEY_LOCAL_MACHINE.ToLower) Then
            hkey = hkey.Replace(HKEY_LOCAL_MACHINE + "\", String.Empty).Replace((HKEY_LOCAL_MACHINE + "\").ToLower, String.Empty)
            reg = My.Computer.Registry.LocalMachine.OpenSubKey(hkey, writable)
        ElseIf hkey.Contains(HKEY_CURRENT_USER) OrElse hkey.Contains(HKEY_CURRENT_USER.ToLower) Then
            hkey = hkey.Replace(HKEY_CURRENT_USER + "\", String.Empty).Replace((HKEY_CURRENT_USER + "\").ToLower, String.Empty)
            reg = My.Computer.Registry.CurrentUser.OpenSubKey(hkey, writable)
        Else
            reg = Nothing
        End If
        Return reg
    End Function


#Region "Quick access"
    ''' <summary>
    ''' A missing key yields Nothing from Registry. Array.Resize on Nothing creates an empty array,
    ''' so callers always get an array.
    ''' </summary>
    Shared Function GetSubRegNames(path As String) As String()
        Dim n As String() = DirectCast(Registry(path, WORK.SubKeyNames), String())
        If n Is Nothing Then Array.Resize(n, 0)
        Return n
    End Function
    ''' <summary>
    ''' Returns Nothing when the key or value is missing. A stored value is converted to text with
    ''' CStr.
    ''' </summary>
    Shared Function GetValue(path As String, valueName As String) As String
        Return DirectCast(Registry(path, WORK.Value, valueName), String)
    End Function
    ''' <summary>
    ''' Writes only to an existing key, because OpenSubKey does not create one. The kind defaults to
    ''' DWord, and any failure is swallowed.
    ''' </summary>
    Shared Sub SetValue(path As String, valueName As String, newValue As Object, Optional valueKind As RegistryValueKind = RegistryValueKind.DWord)
        Registry(path, WORK.Value, valueName, valueKind) = newValue
    End Sub
    ''' <summary>
    ''' The caller owns the returned key and must close it, as Exists does with Using.
    ''' </summary>
    Shared Function GetSubReg(path As String) As RegistryKey
        Return DirectCast(Registry(path, WORK.SubReg), RegistryKey)
    End Function

#End Region


#Region "Principal"
    ''' <summary>
    ''' Selects what the Registry getter returns. None opens and closes the key and yields Nothing.
    ''' </summary>
    Private Enum WORK
        None
        Value
        SubKeyNames
        SubReg
    End Enum

    ''' <summary>
    ''' Serializes readers in the Registry getter. The setter does not take this lock.
    ''' </summary>
    Private Shared ReadOnly _readLock As New Object

    ''' <summary>
    ''' Get and Set share this property, so every path-based access opens its key the same way. The
    ''' optional arguments matter only for the WORK chosen.
    ''' </summary>
    Private Shared Property Registry(hkey As String, Optional returnRes As WORK = WORK.None, Optional valueName As String = Nothing, Optional valueKind As RegistryValueKind = RegistryValueKind.DWord) As Object
        Get
            ' One read at a time: Mono's registry, read from two threads at once, misses values that are there.
            SyncLock _readLock
                Dim reg As RegistryKey = OpenSubKey(hkey, False)
                Try
                    If reg Is Nothing Then
                    Else
                        Select Case returnRes
                            Case WORK.Value
                                Dim v As String = CStr(reg.GetValue(valueName))
                                reg.Close()
                                reg = Nothing
                                Return v
                            Case WORK.SubKeyNames
                                Dim r As String() = reg.GetSubKeyNames()
                                reg.Close()
                                reg = Nothing
                                Return r
                            Case WORK.SubReg
                                ' Returned open, so the final close is skipped and closing is left
                                ' to the caller.
                                Return reg
                        End Select
                    End If
                Catch ex As Exception
                End Try
                ' Reached for a missing key, for None, or after an exception. It closes the key if
                ' it is still open and reports Nothing.
                If reg IsNot Nothing Then reg.Close()
                Return Nothing
            End SyncLock
        End Get


        Set(value As Object)
            ' Opens the key writable. A missing key or an unsupported root means nothing is
            ' written.
            Dim reg As RegistryKey = OpenSubKey(hkey, True)
            If reg Is Nothing Then
            Else
                Try
                    reg.SetValue(valueName, value, valueKind)
                Catch ex As Exception
                End Try
                reg.Close()
                reg = Nothing
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
