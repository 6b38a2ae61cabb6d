' Keeps a collection of setup driver packages that are found by scanning the current working
' directory and its subfolders for package description files. A refresh counts all files under
' that directory and rebuilds the items only when the count changes, a forced refresh is pending,
' or an item has been disposed, reporting progress file by file. The public methods install
' packages through DPInst, add a new package with a two-step folder dialog and a builder, or
' delete a package folder, and then trigger a device manager refresh. Every folder dialog clears
' RefreshBlocked while it is open and restores it in a Finally block.
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports DALDATOR.Core.Common.DeviceManager.Controls
Imports DALDATOR.Core.Common.DeviceManager.Functions
Imports DALDATOR.Core.INTERFACEs

Imports DALDATOR.Core.Common.DeviceManager.Controls.Properties
Imports DALDATOR.Core.Common.DeviceManager.Enums
Imports DALDATOR.Core.Common.DeviceManager.Classes
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace Classes

Public Class DriverPackageCollection__setup
    Inherits DriverPackageCollection
    Implements IDriverPackageCollection__setup

    ''' <summary>
    ''' Total number of files under the scanned directory, used as the upper bound for progress
    ''' reports during a rebuild.
    ''' </summary>
    Private _fileCount As Integer
    ''' <summary>
    ''' Running index of files visited during a rebuild, so progress goes from 0 up to _fileCount.
    ''' </summary>
    Private _fileCounter As Integer
    ''' <summary>
    ''' File count at the last rebuild; an equal count on the next refresh lets the rebuild be
    ''' skipped.
    ''' </summary>
    Private _lastFileCount As Integer

    ''' <summary>
    ''' A content change that keeps the file count the same would be skipped by the count comparison
    ''' alone, so the next refresh is forced before the base handles the event.
    ''' </summary>
    Protected Overrides Sub OnMonitoredContentChanged(e As EventArgs.MonitorContentChangedEventArgs)
        DeviceManager.ForceItemsRefreshByNextDeviceManagerRefresh()
        MyBase.OnMonitoredContentChanged(e)
    End Sub

    Public Overrides Function ToString() As String
        ' Every occurrence of "DRVs" in the base text gets the "__setup" suffix, which tells this
        ' collection apart from the plain driver package collection.
        Return MyBase.ToString.Replace("DRVs", "DRVs__setup")
    End Function

    Public Sub New(deviceManager As IDeviceManager)
        MyBase.New(deviceManager)
    End Sub
    Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
        Return New ToolContextMenuDeviceManager__DriverPackages__setup(DeviceManager)
    End Function

    ''' <summary>
    ''' Defaults to overriding existing installs, so every package in the collection is attempted.
    ''' </summary>
    Public Overridable Function DPInstInstallDriverPackages() As ExeResponse Implements IDriverPackageCollection__setup.DPInstInstallDriverPackages
        Return DPInstInstallDriverPackages(True)
    End Function
    ''' <summary>
    ''' The items are copied into a separate list so the loop runs over a snapshot. Packages are
    ''' installed in order and the loop stops at the first failure. For example, with three packages
    ''' where the second fails, responses holds two entries and the third is never attempted. With
    ''' overrideExisting False, installed packages add no response.
    ''' </summary>
    Public Overridable Function DPInstInstallDriverPackages(overrideExisting As Boolean) As ExeResponse Implements IDriverPackageCollection__setup.DPInstInstallDriverPackages
        Dim result As New ExeResponse
        Dim responses As New List(Of ExeResponse)
        Dim list As New List(Of IDriverPackage)
        list.AddRange(Me)
        For Each driverPackage As IDriverPackage In list
            If driverPackage.Installed = False OrElse overrideExisting = True Then
                result = driverPackage.DPInstInstallDriverPackage
                responses.Add(result)
                If result.IsSuccess = False Then
                    Exit For
                End If
            End If
        Next

        ' The collected responses are merged into one DPInst response.
        Return DeviceManger.getResponseFromResponses(responses, False, ExeWrapperType.DPInst)
    End Function

    ''' <summary>
    ''' Lets the user pick any folder and installs it as a temporary package without adding it to
    ''' the collection. Returns Nothing when the dialog is not confirmed, and an error response when
    ''' the folder holds no package.
    ''' </summary>
    Public Overridable Function DPInstInstallDriverPackageByFolderBrowserDialog() As ExeResponse Implements IDriverPackageCollection__setup.DPInstInstallDriverPackageByFolderBrowserDialog
        Dim title = "Open driver package"
        Dim folderEmpty = "Driver package is empty"
        If DeviceManager IsNot Nothing Then
            If DeviceManager.Language IsNot Nothing Then
                title = DeviceManager.Language.[Get](TranslateDeviceManager.Dlg_OpenDRV, title)
                folderEmpty = DeviceManager.Language.[Get](TranslateDeviceManager.DRV_Empty, folderEmpty)
            End If
        End If
        Using ofd As New FolderBrowserDialog
            ofd.Description = title
            ' The dialog starts in the "usb drivers" folder below the current directory.
            ofd.SelectedPath = DirectoryEx.CcDir(CurDir) & "usb drivers"
            ofd.ShowNewFolderButton = False
            Dim result As DialogResult = Windows.Forms.DialogResult.None
            Dim refresh As Boolean = False
            Try
                ' A blocked refresh is lifted while the modal dialog is open; the Finally block
                ' puts the block back even if showing the dialog throws.
                refresh = DeviceManager.RefreshBlocked
                If refresh Then
                    DeviceManager.RefreshBlocked = False
                End If

                ' Without an invokable control the dialog is shown directly on the calling thread;
                ' otherwise it is marshalled to that control's thread through Invoke.
                If DeviceManager.InvokableControl Is Nothing Then
                    result = ofd.ShowDialog(DeviceManager.InvokableControl)
                Else
                    result = CType(DeviceManager.InvokableControl.Invoke(Function() ofd.ShowDialog(DeviceManager.InvokableControl)), DialogResult)
                End If
            Finally
                If refresh Then
                    DeviceManager.RefreshBlocked = True
                End If
            End Try
            If result = Windows.Forms.DialogResult.OK Then
                ' The package is only needed for this one install, so the Using block disposes it
                ' once the response is returned.
                Using driverPackage As New DriverPackage(DeviceManager, New IO.DirectoryInfo(ofd.SelectedPath))
                    If driverPackage.IsEmpty Then
                        Return New ExeResponse(folderEmpty, ExeResponse.messageBoxStyle.ERR, ExeWrapperType.Devcon)
                    Else
                        Return driverPackage.DPInstInstallDriverPackage
                    End If
                End Using
            Else
                Return Nothing
            End If
        End Using
    End Function

    ''' <summary>
    ''' The first dialog picks the provider folder, starting on the desktop. The second picks the
    ''' package subfolder, starting inside the chosen provider folder. A cancelled dialog returns
    ''' Nothing, which fails Directory.Exists, so the method returns False. It returns True only
    ''' when the builder succeeds, after which the device manager picks up the new items.
    ''' </summary>
    Public Function AddNewDriverPackageByFolderBrowserDialog() As Boolean Implements IDriverPackageCollection__setup.AddNewDriverPackageByFolderBrowserDialog
        Dim folderBrowserProvider = "Select please the folder (marked with the provider name) (Example FTDI). It must contain the sub folder, which contains the driver package."
        Dim folderBrowserDriverPackage = "Select please the sub folder or the driver package that contains both x86 and x64 *.INF files (Example v1, 08.03.2017, 2.12.26)"
        If DeviceManager IsNot Nothing Then
            If DeviceManager.Language IsNot Nothing Then
                folderBrowserProvider = DeviceManager.Language.[Get](TranslateDeviceManager.Dlg_AddDrv_step1, folderBrowserProvider)
                folderBrowserDriverPackage = DeviceManager.Language.[Get](TranslateDeviceManager.Dlg_AddDrv_step2, folderBrowserDriverPackage)
            End If
        End If
        ' showFolderBrowserDialog always invokes through InvokableControl, so a missing control is
        ' rejected before any dialog opens.
        If DeviceManager.InvokableControl Is Nothing Then
            Throw New ExNullParamException("DriverPackageCollection__setup.DeviceManager")
        Else
            Dim providerDir As String = showFolderBrowserDialog(My.Computer.FileSystem.SpecialDirectories.Desktop, folderBrowserProvider)
            If IO.Directory.Exists(providerDir) Then
                Dim driverPackageDir As String = showFolderBrowserDialog(providerDir, folderBrowserDriverPackage)
                If IO.Directory.Exists(driverPackageDir) Then
                    If New DriverPackageCollection__setup_riverPackageBuilder(DeviceManager, providerDir, driverPackageDir).build = True Then
                        DeviceManager.RefreshNewItems()
                        Return True
                    End If
                End If
            End If
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the selected path, or Nothing when the dialog is not confirmed. RefreshBlocked is
    ''' lifted for the dialog's lifetime and restored in Finally.
    ''' </summary>
    Private Function showFolderBrowserDialog(startDir As String, description As String) As String
        Dim [resume] = False
        Try
            [resume] = DeviceManager.RefreshBlocked
            If [resume] Then
                DeviceManager.RefreshBlocked = False
            End If
            Using ofd As New FolderBrowserDialog
                ofd.Description = description
                ofd.SelectedPath = startDir
                ofd.ShowNewFolderButton = False
                If CType(DeviceManager.InvokableControl.Invoke(Function() ofd.ShowDialog(DeviceManager.InvokableControl)), DialogResult) = DialogResult.OK Then
                    Return ofd.SelectedPath
                End If
            End Using
            Return Nothing
        Finally
            If [resume] Then
                DeviceManager.RefreshBlocked = True
            End If
        End Try
    End Function
    ''' <summary>
    ''' Deletes the package's setup folder recursively, with all of its contents, and always returns
    ''' True. The folder is not checked against the collection. The refresh that follows rescans the
    ''' directory, so the deleted package drops out of the items.
    ''' </summary>
    Public Function DeleteDriverPackage(driverPackage As IDriverPackage) As Boolean Implements IDriverPackageCollection__setup.DeleteDriverPackage
        Dim folder As String = driverPackage.SetupPackageFolder
        If IO.Directory.Exists(folder) Then
            My.Computer.FileSystem.DeleteDirectory(folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
        DeviceManager.RefreshNewItems()
        Return True
    End Function

    Protected Overrides Function refreshMethod() As Boolean
        ' Or, not OrElse, makes the base refresh run even when this scan already reported a
        ' change; the result is True if either part changed anything.
        Return readAppDriverPackages() Or MyBase.refreshMethod
    End Function

#Region "Monitoring"

    ''' <summary>
    ''' Returns False without touching the items when no refresh is forced, the count equals
    ''' _lastFileCount and no item is disposed. For example, with 120 files last time and 120 now,
    ''' nothing is rebuilt. With 121 files, the collection is cleared and filled again, and 121 is
    ''' stored.
    ''' </summary>
    Private Function readAppDriverPackages() As Boolean
        Dim actFolder As String = CurDir()

        Dim counter As Integer = 0
        Dim count As Integer = getFileCount(actFolder, counter)

        If _forceItemsRefreshByNextDeviceManagerRefresh Then
            ' The force flag is used up by this one rebuild.
            _forceItemsRefreshByNextDeviceManagerRefresh = False

        ElseIf count = _lastFileCount Then
            Dim hasDisposed As Boolean = False
            ' Even at an unchanged count, a disposed item means the list holds unusable packages,
            ' so it must be rebuilt.
            For Each dp In Me
                If dp.IsDisposed = True Then
                    hasDisposed = True
                    Exit For
                End If
            Next
            If hasDisposed = False Then
                Return False
            End If
        End If


        Try

            _fileCounter = 0
            _fileCount = count
            If Progress.IsRunning = False Then
                Progress.RaiseProgressBegin()
            End If
            Progress.ReportProgress(_fileCounter, _fileCount)

            Me.Clear(True)

            readAppDriverPackages(actFolder, Me)

            ' The new count is stored only after a rebuild has completed; if the scan throws, the
            ' next refresh sees a count difference again.
            _lastFileCount = count
            DeviceManger.WriteLine(DeviceManger.StudySubject.newItems, "Neue Elemente Erstellt    >>setup pakete")


        Finally
            If Progress.IsRunning = False Then
                Progress.RaiseProgressCompleted(System.EventArgs.Empty)
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The count is passed ByRef so every recursive call adds to the same total; the return value
    ''' is that accumulated total. A missing folder leaves the count unchanged.
    ''' </summary>
    Private Function getFileCount(folder As String, ByRef count As Integer) As Integer

        If IO.Directory.Exists(folder) Then
            Dim Files As String() = IO.Directory.GetFiles(folder)

            If Files IsNot Nothing Then
                count += Files.Length
            End If

            Dim subDir As String() = IO.Directory.GetDirectories(folder)

            For Each fol As String In subDir
                getFileCount(fol, count)
            Next
        End If

        Return count
    End Function
    ''' <summary>
    ''' Walks the same tree in the same way as getFileCount, so _fileCounter ends at _fileCount. A
    ''' match needs "DRIVERPACKAGE" anywhere in the upper-cased full path and a ".TXT" ending. For
    ''' example, both "...\Vendor\driverPackage.txt" and "...\driverPackages\notes.txt" match.
    ''' </summary>
    Private Sub readAppDriverPackages(folder As String, ByRef driverPackages As IDriverPackageCollection)

        If IO.Directory.Exists(folder) Then
            Dim files As String() = IO.Directory.GetFiles(folder)

            If files IsNot Nothing Then
                For Each file As String In files
                    _fileCounter += 1
                    Progress.ReportProgress(_fileCounter, _fileCount)

                    ' The file is checked again because it may have been removed since GetFiles
                    ' listed it.
                    If IO.File.Exists(file) Then
                        If file.ToUpper.Contains("driverPackage".ToUpper) AndAlso file.ToUpper.EndsWith(".txt".ToUpper) Then
                            Dim dp As New DriverPackage(Me.DeviceManager, file)
                            ' The template lookup may return a different instance; that result is
                            ' the one added to the collection.
                            dp = DirectCast(tryCreateDriverPackageNewUsingAvailableTemplates(dp), DriverPackage)

                            DirectCast(driverPackages, DriverPackageCollection).Add(dp)
                        End If
                    End If
                Next
            End If
            For Each subfolder As String In IO.Directory.GetDirectories(folder)
                readAppDriverPackages(subfolder, driverPackages)
            Next subfolder
        End If
    End Sub

    ''' <summary>
    ''' The monitored path, filter and subdirectory setting together cover the same tree that
    ''' readAppDriverPackages scans, so any file change there can raise a content-change event.
    ''' </summary>
    Protected Overrides ReadOnly Property monitorPath As String
        Get
            Return CurDir()
        End Get
    End Property
    Protected Overrides ReadOnly Property monitorFilter As String
        Get
            Return "*.*"
        End Get
    End Property
    Protected Overrides ReadOnly Property IncludeSubdirectories As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Supplies the setup-specific notification object for this collection.
    ''' </summary>
    Protected Overrides Function CreateNotificationsObject() As IT
        Return New DriverPackageCollectionNotification__setup(Me)
    End Function
End Class
End Namespace
