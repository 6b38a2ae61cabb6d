' Builds a driver package for the user from a provider folder and a driver package folder. The
' constructor works out target paths under a user drivers folder inside the current directory,
' plus the prefix that is cut from INF paths. build asks, for each of a fixed list of OS and bit
' combinations, which INF files apply and stores the choices in shared OSDriverPackage objects. It
' then copies the source package folder to the target and writes a text file. That file holds an
' embedded template followed by one line per chosen INF file.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Windows.Forms
Imports DALDATOR.Core.Common.DeviceManager
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Extensions
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Runtime.Extensions
Imports DALDATOR.Core.UI.CTL.UserControls

Namespace Classes


    Friend Class DriverPackageCollection__setup_riverPackageBuilder
        Private _source__providerFolder As String
        Private _source__driverPackageFolder As String

        Private _target__providerFolder As String
        Private _target__driverPackageFolder As String
        Private _target__infDir As String
        Private _userUsbDriversFolder As String
        Private _driverPackageTxtFilefullname As String
        Friend WithEvents SplitContainer1 As SplitContainer
        Private _driverPackageTxtFolder As String
        ''' <summary>
        ''' Holds the shared OSDriverPackage instances in a fixed order, and that order sets the
        ''' order of both the dialogs and the written lines.
        ''' </summary>
        Private _osDriverPackages As New OSDriverPackages()
        Private _deviceManager As IDeviceManager

        ''' <summary>
        ''' One OS and bit combination, plus the INF files chosen for it.
        ''' </summary>
        <DebuggerNonUserCode()>
        <DebuggerDisplay("{ToString}")>
        Public Class OSDriverPackage
            Public Files As New List(Of String)
            Public OS As String
            Public Bit As String

            ''' <summary>
            ''' These instances are Shared, so their Files lists are shared by every builder; build
            ''' compares against them with Is, so they must stay the same objects.
            ''' </summary>
            Public Shared All_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_All)
            Public Shared All_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_All)
            Public Shared XP_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_XP)
            Public Shared XP_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_XP)
            Public Shared VISTA_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_VISTA)
            Public Shared VISTA_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_VISTA)
            Public Shared W7_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W7)
            Public Shared W7_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W7)
            Public Shared W8_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W8)
            Public Shared W8_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W8)
            Public Shared W81_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W81)
            Public Shared W81_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W81)
            Public Shared W10_x86 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x86, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W10)
            Public Shared W10_x64 As New OSDriverPackage(DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_x64, DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_OS_W10)

            ''' <summary>
            ''' Formats as OS, then bit, then the file count, for example "{OS} {Bit} (2)files".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return String.Format("{0} {1} ({2})files", OS, Bit, Files.Count)
            End Function
            ''' <summary>
            ''' Bit comes before os in the parameters, which is the order the shared fields pass
            ''' them in.
            ''' </summary>
            Public Sub New(ByVal bit As String, ByVal os As String)
                Me.OS = os
                Me.Bit = bit
            End Sub
        End Class

        <DebuggerNonUserCode()>
        Public Class OSDriverPackages
            Inherits List(Of OSDriverPackage)

            ''' <summary>
            ''' Adds all fourteen combinations, both All entries first, then each OS as an x86/x64
            ''' pair.
            ''' </summary>
            Public Sub New()
                MyBase.Add(OSDriverPackage.All_x86)
                MyBase.Add(OSDriverPackage.All_x64)
                MyBase.Add(OSDriverPackage.XP_x86)
                MyBase.Add(OSDriverPackage.XP_x64)
                MyBase.Add(OSDriverPackage.VISTA_x86)
                MyBase.Add(OSDriverPackage.VISTA_x64)
                MyBase.Add(OSDriverPackage.W7_x86)
                MyBase.Add(OSDriverPackage.W7_x64)
                MyBase.Add(OSDriverPackage.W8_x86)
                MyBase.Add(OSDriverPackage.W8_x64)
                MyBase.Add(OSDriverPackage.W81_x86)
                MyBase.Add(OSDriverPackage.W81_x64)
                MyBase.Add(OSDriverPackage.W10_x86)
                MyBase.Add(OSDriverPackage.W10_x64)

                ' Because the entries are shared, files picked by an earlier builder would
                ' otherwise still be listed.
                ClearFiles()
            End Sub


            Public Sub ClearFiles()
                For Each varOSDriverPackage As OSDriverPackage In Me
                    varOSDriverPackage.Files.Clear()
                Next varOSDriverPackage
            End Sub
        End Class


        ''' <summary>
        ''' Only computes paths; nothing on disk is touched until build runs.
        ''' </summary>
        Public Sub New(ByVal deviceManager As IDeviceManager, ByVal providerFolder As String, ByVal driverPackageFolder As String)
            providerFolder = DirectoryEx.CcDir(providerFolder)
            driverPackageFolder = DirectoryEx.CcDir(driverPackageFolder)

            _deviceManager = deviceManager
            _source__providerFolder = providerFolder
            _source__driverPackageFolder = driverPackageFolder

            ' The package folder's own name is searched as "\name", and its last occurrence is
            ' removed, leaving the part of the path in front of it. If the name is not found, the
            ' whole folder is kept. writeLine later swaps this prefix for ".".
            _target__infDir = getDirectoryName(driverPackageFolder)
            If String.IsNullOrEmpty(_target__infDir) = False Then _target__infDir = "\" & _target__infDir
            Dim varInfDirIndex As Integer = driverPackageFolder.LastIndexOf(_target__infDir, StringComparison.Ordinal)
            If varInfDirIndex >= 0 Then _target__infDir = driverPackageFolder.Remove(varInfDirIndex, _target__infDir.Length) Else _target__infDir = driverPackageFolder

            ' The target folder depends on the process's current directory at the moment of
            ' construction.
            _userUsbDriversFolder = DirectoryEx.CcDir(FileSystem.CurDir)
            _userUsbDriversFolder &= DALDATOR.Core.Common.DeviceManager.Strings.DeviceManger.String_usbDrivers_user & "\"

            _target__providerFolder = _userUsbDriversFolder & getDirectoryName(providerFolder)
            ' Nests the package under the provider, so the layout is user folder, then provider
            ' name, then package name.
            _target__driverPackageFolder = _userUsbDriversFolder & getDirectoryName(providerFolder) & getDirectoryName(driverPackageFolder)

            _driverPackageTxtFolder = _target__providerFolder

            ' The text file sits in the target provider folder, next to the copied package folder
            ' rather than inside it.
            _driverPackageTxtFilefullname = _driverPackageTxtFolder & Strings.DeviceManger.String_driverPackage_Txt
        End Sub

        ''' <summary>
        ''' Splits on backslashes and takes the last segment, or the second-to-last when the path
        ''' ends in a backslash. For example, both "C:\A\B" and "C:\A\B\" give "B", while an empty
        ''' string gives an empty name.
        ''' </summary>
        Private Function getDirectoryName(ByVal s As String) As String
            Dim varSplits() As String = s.Split(CChar("\"))
            If s.EndsWith("\") Then
                Return DirectoryEx.CcDir(varSplits(varSplits.Length - 2))
            Else
                Return DirectoryEx.CcDir(varSplits(varSplits.Length - 1))
            End If
        End Function
        ''' <summary>
        ''' Returns True in every case that completes; a cancelled dialog just leaves that
        ''' combination without files.
        ''' </summary>
        Friend Function build() As Boolean
            Dim FileRequired As String = "{0} requires uniqe *.INF file or files?"
            Dim FileDlgTitle As String = "Select the {0} *.INF file or files for {1} OS"

            If _deviceManager IsNot Nothing AndAlso _deviceManager.Language IsNot Nothing Then
                FileRequired = _deviceManager.Language.Get(TranslateDeviceManager.Msg_UniqueFilesReq, FileRequired)
                FileDlgTitle = _deviceManager.Language.Get(TranslateDeviceManager.Msg_SelectOS, FileDlgTitle)
            End If
            ' Inserts a second placeholder after the first, even in translated text, so the
            ' question shows OS and then bit.
            FileRequired = FileRequired.Replace("{0}", "{0} {1}")
            FileDlgTitle = FileDlgTitle

            With _osDriverPackages
                .ClearFiles()
                For Each varOSDriverPackage As OSDriverPackage In _osDriverPackages
                    ' Both All combinations always open the file dialog; each specific OS opens it
                    ' only after the user answers Yes.
                    If varOSDriverPackage Is OSDriverPackage.All_x86 OrElse varOSDriverPackage Is OSDriverPackage.All_x64 OrElse _deviceManager.ShowMessage(String.Format(FileRequired, varOSDriverPackage.OS, varOSDriverPackage.Bit), MsgBoxStyle.Question) = Windows.Forms.DialogResult.Yes Then
                        Dim varOpenFileDlg As New OpenFileDialog
                        Using varOpenFileDlg
                            ' The default title receives the bit where {0} stands and the OS where
                            ' {1} stands.
                            varOpenFileDlg.Title = String.Format(FileDlgTitle, varOSDriverPackage.Bit, varOSDriverPackage.OS)
                            varOpenFileDlg.InitialDirectory = _source__driverPackageFolder
                            varOpenFileDlg.Filter = New Structures.FileExtention(".inf").Filter
                            varOpenFileDlg.Multiselect = True
                            ' The dialog is shown through the device manager's control, so it runs
                            ' on that control's thread and has it as owner; the result comes back
                            ' as an Object and is converted to compare with OK.
                            Dim varAnswer As Integer = CInt(_deviceManager.InvokableControl.Invoke(Function() varOpenFileDlg.ShowDialog(_deviceManager.InvokableControl)))
                            If varAnswer = DialogResult.OK Then
                                For Each varFilefullname As String In varOpenFileDlg.FileNames
                                    varOSDriverPackage.Files.Add(varFilefullname)
                                Next
                            End If
                        End Using
                    End If
                Next
            End With

            ' Runs after all the prompts, even when no file was chosen, so the copy and the
            ' template are always written.
            createDriverPackageText()
            Return True
        End Function
        Private Sub createDriverPackageText()
            ' Overwrite is True, so files already in the target package folder are replaced.
            My.Computer.FileSystem.CopyDirectory(_source__driverPackageFolder, _target__driverPackageFolder, True)
            ' Writes the embedded template first, replacing any earlier file; the writer below
            ' opens in append mode, so the INF lines follow the template.
            File.WriteAllBytes(_driverPackageTxtFilefullname, My.Resources.driverPackageTxt)
            Using varWriter As New StreamWriter(_driverPackageTxtFilefullname, True)
                With _osDriverPackages
                    For Each varOSDriverPackage As OSDriverPackage In _osDriverPackages
                        writeLine(varWriter, varOSDriverPackage)
                    Next
                End With
            End Using
            Dim FinishMessage As String = "Driver package has been successfully built and copied"
            If _deviceManager IsNot Nothing AndAlso _deviceManager.Language IsNot Nothing Then
                FinishMessage = _deviceManager.Language.Get(TranslateDeviceManager.Msg_SuccessfullyBuilt, FinishMessage)
            End If
            ' The path of the folder holding the text file is shown after the localized message,
            ' on a new line.
            FinishMessage &= "{0}{1}"
            _deviceManager.ShowMessage(String.Format(FinishMessage, vbNewLine, _driverPackageTxtFolder), MsgBoxStyle.Information)
        End Sub
        ''' <summary>
        ''' Writes one line per chosen file that still exists, in the form "{OS}_{Bit}=path", or
        ''' "{Bit}=path" for the All entries.
        ''' </summary>
        Private Sub writeLine(ByVal writer As StreamWriter, ByVal osDriverPackage As OSDriverPackage)
            For Each varFilefullname As String In osDriverPackage.Files
                If File.Exists(varFilefullname) Then
                    Dim varOS As String = osDriverPackage.OS
                    If varOS = Core.Common.DeviceManager.Strings.DeviceManger.String_OS_All Then
                        varOS = String.Empty
                    ElseIf varOS <> Core.Common.DeviceManager.Strings.DeviceManger.String_OS_All Then
                        varOS &= "_"
                    End If
                    ' Every occurrence of the computed prefix becomes ".", so a file below that
                    ' folder is written as a path relative to it, such as ".\Pkg\a.inf".
                    Dim varText As String = String.Format("{0}{1}={2}", varOS, osDriverPackage.Bit, varFilefullname.Replace(_target__infDir, "."))
                    writer.WriteLine(varText)
                End If
            Next
        End Sub

    End Class

End Namespace
