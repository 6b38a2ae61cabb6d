' Models a driver package, meaning a set of INF driver files that share a provider, date, version
' and VID, taken from the first file. It can be built empty, as a template with only an expected
' file count, as a deep copy of another package, from given files, from a folder scan, or from a
' setup text file that maps an OS and bit key to INF paths. Setup-or-OEM type is decided by the
' first driver file and then chooses the notifications, context menu and ToString format. Each
' constructor sets its fields first, then sets _baseCreated and calls the two create methods.
' Dispose releases the driver files only when the package owns them.
Namespace Classes
    <System.Diagnostics.DebuggerDisplay("{ToString}")>
    Public Class DriverPackage
        Inherits T
        Implements DALDATOR.Core.INTERFACEs.IDriverPackage

#Region "Fields"
        ''' <summary>
        ''' Multiple drivers
        ''' </summary>
        Protected _driverFiles As New List(Of INTERFACEs.IDriverFile)
        Protected _provider As String
        Protected _vID As String
        Protected _folder, _setupPackageFolder, _setupPackageFullFilename As String
        Protected _driverVersion As Version
        Protected _driverDate As DateTime
        ''' <summary>
        ''' Set only by the template constructor or copied from another package; read through
        ''' IsTemplate, which ToString checks before IsEmpty.
        ''' </summary>
        Private _isTemplate As Boolean
        ''' <summary>
        ''' Guard flag for the overridden create methods: while it is False they return Nothing.
        ''' Each constructor sets it only after its fields are filled, so menus and notifications
        ''' are built from complete state.
        ''' </summary>
        Protected _baseCreated As Boolean
        ''' <summary>
        ''' True when this package owns its driver files: always for copies, folder scans and setup
        ''' files, and given by the caller for the array constructors. Dispose disposes the files
        ''' only when it is set.
        ''' </summary>
        Friend _disposeDriverFilesOnDispose As Boolean
        ''' <summary>
        ''' The number of INF files the package should have, compared with DriverFiles.Count in
        ''' Installed; for templates it comes from the caller, otherwise from the file array length.
        ''' </summary>
        Private _expectedDriverFileCount As Integer
        ''' <summary>
        ''' One list reused as the result buffer of InstalledUsbDevicesByThisDriverPackage, so each
        ''' read empties the list returned by the previous read.
        ''' </summary>
        Private _helper__installedUsbDevices As New List(Of INTERFACEs.IUSB)
        ''' <summary>
        ''' Sorts newest first: a package with a later date returns -1 and comes before the other.
        ''' Equal dates fall back to version, where a lower version returns 1 and sorts after the
        ''' higher one; only equal date and equal version return 0.
        ''' </summary>
        Public Function CompareTo(ByVal sender As Object) As Integer Implements System.IComparable.CompareTo
            ' first sort by date then by version
            If TypeOf sender IsNot DALDATOR.Core.INTERFACEs.IDriverPackage Then Throw New ArgumentException(String.Format("Comparing object must be from type '{0}' and not from type '{1}'", TypeName(Me), TypeName(sender).ToString))
            ' The names describe the opposite order: "higherThanParam" (1) is returned when this
            ' package is older or lower, which places it later in an ascending sort.
            Const equalToParam As Integer = 0, lowerThanParam As Integer = -1, higherThanParam As Integer = 1
            Dim dp As INTERFACEs.IDriverPackage = sender
            ' Select Case on a Date compares by value, so "Case dp.DriverDate" is an equality test
            ' and the two "Case Is" branches cover earlier and later.
            Select Case DriverDate
                Case dp.DriverDate
                    Select Case DriverVersion
                        Case dp.DriverVersion : Return equalToParam
                        Case Is < dp.DriverVersion : Return higherThanParam
                        Case Is > dp.DriverVersion : Return lowerThanParam
                    End Select
                Case Is < dp.DriverDate : Return higherThanParam
                Case Is > dp.DriverDate : Return lowerThanParam
            End Select
            ' Reached only when no branch above returned, i.e. none of the date or version cases
            ' matched.
            Throw New Exception("ErrorProgramming ;(")
        End Function
        ''' <summary>
        ''' Builds the notification prototypes that match the package type. Setup packages get the
        ''' six setup notifications plus copies of the DeviceManager's setup list; OEM packages get
        ''' the three installed notifications plus copies of the installed list. Neither type gives
        ''' an empty array, and Nothing is returned before construction finishes.
        ''' </summary>
        Protected Overrides Function createSupportedNotifyArray() As INTERFACEs.IUserNotify()
            If _baseCreated = False Then
                Return Nothing
            End If
            Dim userNotifyList As New List(Of INTERFACEs.IUserNotify)
            If Me.IsSetupPackage Then
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.DriverPackageNotFound)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.DriverPackageMissingInfFilePart)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.DriverPackageUsingDifferentInfFiles)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.EquivalentDriverPackageInUse)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.ReadyToInstall__singleInstall)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__setup.DriverPackage__setup.ReadyToInstall__coreInstall)
                ' DeviceManager must be a DeviceManager here, or the cast throws
                ' InvalidCastException.
                For Each item In DirectCast(DeviceManager, Classes.DeviceManager)._userNotifyList_DRV__setup
                    ' Each entry is copied so that this package's notifications have state
                    ' separate from the DeviceManager's shared list.
                    userNotifyList.Add(item.Copy)
                Next
            ElseIf Me.IsOemPackage Then
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__installed.DriverPackage__installed.DriverPackageNotFound)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__installed.DriverPackage__installed.DriverPackageInfFilePartNotInstalled)
                userNotifyList.Add(New Common.DeviceManager.Notify.DriverPackage__installed.DriverPackage__installed.DriverPackageUsingDifferentInfFiles)
                ' Same cast requirement as the setup branch: DeviceManager must be a
                ' Classes.DeviceManager.
                For Each item In DirectCast(DeviceManager, Classes.DeviceManager)._userNotifyList_DRV__installed
                    userNotifyList.Add(item.Copy)
                Next
            End If
            Return userNotifyList.ToArray
        End Function
        ''' <summary>
        ''' Only delegates to the base; kept as an override point for the interface.
        ''' </summary>
        Public Overrides Function FindSolution() As Core.Enums.FindSolutionResult
            Return MyBase.FindSolution
        End Function
        Public Overrides ReadOnly Property FindSolutionRequired As Boolean
            Get
                Return MyBase.FindSolutionRequired
            End Get
        End Property
        ''' <summary>
        ''' The checks run in a set order: null files, then template, then empty, then the setup or
        ''' OEM format. A template has no files, so it must be caught before the empty check would
        ''' give the "not found" text.
        ''' </summary>
        Public Overrides Function ToString() As String
            If DriverFiles Is Nothing Then Return "DriverPackage Null: <DriverFiles=null>"
            If IsTemplate Then Return String.Format("DriverPackage Template: {0}, VID_{1}, infCount={2}", Provider, VID, ExpectedDriverFileCount)
            If IsEmpty Then
                Dim emptyPackage = "Driver package not found or contains no driver(s)"
                ' Uses the localized "not found" text when a language is available, with the
                ' English text as its fallback.
                If DeviceManager IsNot Nothing AndAlso DeviceManager.Language IsNot Nothing Then
                    emptyPackage = DeviceManager.Language.Get(Enums.TranslateDeviceManager.DRV_NotFound, emptyPackage)
                End If
                Return emptyPackage
            End If
            Dim infStr As String = Nothing, date_ As String = Nothing, versionText As String = Nothing
            If IsSetupPackage Then
                infStr = "setup"
            ElseIf IsOemPackage Then
                ' Builds a list of OEM numbers. Each INF name loses its extension, is uppercased
                ' and has "OEM" removed, so files "oem12.inf" and "oem15.inf" give "12, 15".
                For Each df In DriverFiles
                    ' The separator goes before every entry but the first, because infStr is still
                    ' empty at that point.
                    If Not String.IsNullOrEmpty(infStr) Then infStr &= ", "
                    Dim infFilename As String = df.infFilefullname
                    If Not String.IsNullOrEmpty(infFilename) Then
                        infFilename = IO.Path.GetFileNameWithoutExtension(infFilename)
                        infFilename = infFilename.ToUpper
                        infFilename = infFilename.Replace("OEM", "")
                    End If
                    infStr &= infFilename
                Next
            Else
                Return "<not expected driver package type>"
            End If
            ' Date and version text are taken from the first file only; the result looks like
            ' "Provider, date, version (12, 15)".
            For Each df In DriverFiles
                date_ = df.DriverDateText
                versionText = df.DriverVersionText
                Exit For
            Next
            Return String.Format("{0}, {1}, {2} ({3})", Provider, date_, versionText, infStr)
        End Function
#End Region

#Region "Create"
        ''' <summary>
        ''' Creates an empty package with no DeviceManager. _isEmpty is the base field; this class's
        ''' own IsEmpty is computed from DriverFiles.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = True
        End Sub
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager)
            MyBase.New(deviceManager)
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = True
        End Sub
        ''' <summary>
        ''' Template constructor. Me.New() has already run the create methods once with empty state,
        ''' so they run again here after provider, VID and count are set. _isEmpty becomes False,
        ''' but the shadowing IsEmpty still reports True because the template has no files.
        ''' </summary>
        Public Sub New(ByVal provider As String, ByVal vID As String, ByVal expectedDriverFileCount As Integer)
            Me.New()
            _isTemplate = True
            _vID = vID
            _provider = provider
            _expectedDriverFileCount = expectedDriverFileCount
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = False
        End Sub
        ''' <summary>
        ''' Copies driverPackage and then takes only the expected file count from the template, so
        ''' the copy's Installed check measures against the template's count.
        ''' </summary>
        Public Sub New(ByVal driverPackage As INTERFACEs.IDriverPackage, ByVal templateDriverPackage As INTERFACEs.IDriverPackage)
            Me.New(driverPackage)
            _expectedDriverFileCount = templateDriverPackage.ExpectedDriverFileCount
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = driverPackage.IsEmpty
        End Sub
        ''' <summary>
        ''' Deep copy: every driver file is wrapped in a new DriverFile, so this package owns its
        ''' copies and disposes them. CopyNotifications requires driverPackage to be a T, or the
        ''' DirectCast throws.
        ''' </summary>
        Public Sub New(ByVal driverPackage As INTERFACEs.IDriverPackage)
            MyBase.New(driverPackage.DeviceManager)
            _provider = driverPackage.Provider
            _vID = driverPackage.VID
            _folder = driverPackage.Folder
            _driverVersion = driverPackage.DriverVersion
            _driverDate = driverPackage.DriverDate
            _expectedDriverFileCount = driverPackage.ExpectedDriverFileCount
            _isTemplate = driverPackage.IsTemplate
            _disposeDriverFilesOnDispose = True
            For Each item In driverPackage.DriverFiles
                _driverFiles.Add(New DriverFile(item))
            Next
            CopyNotifications(DirectCast(driverPackage, T))
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            ' The setup paths are assigned after the create calls, so those calls decide setup or
            ' OEM from the copied files alone.
            _setupPackageFolder = driverPackage.SetupPackageFolder
            _setupPackageFullFilename = driverPackage.SetupPackageFullFilename
            _isEmpty = driverPackage.IsEmpty
        End Sub
        ''' <summary>
        ''' Will create the DriverPackage from all passed IDriverFiles,
        ''' the folder will be taken from the driverfile objects infFilefullname
        ''' </summary>
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal driverFileArray() As INTERFACEs.IDriverFile, ByVal disposeDriverFilesOnDispose As Boolean)
            ' Takes the caller's file objects without copying them. Ownership follows
            ' disposeDriverFilesOnDispose, and folder, provider, version, date and VID come from
            ' the first file.
            MyBase.New(deviceManager)
            _driverFiles.AddRange(driverFileArray)
            extractInfoFromDriverFileArray(driverFileArray)
            _disposeDriverFilesOnDispose = disposeDriverFilesOnDispose
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = False
        End Sub
        ''' <summary>
        ''' Will create the DriverPackage from all passed IDriverFiles
        ''' </summary>
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal folder As String, ByVal provider As String, ByVal driverVersion As Version, ByVal driverDate As DateTime, ByVal driverFileArray() As INTERFACEs.IDriverFile, ByVal disposeDriverFilesOnDispose As Boolean)
            ' Uses the metadata exactly as given rather than reading it from the files. The
            ' expected count equals the array length, and _vID is left unset.
            MyBase.New(deviceManager)
            _driverFiles.AddRange(driverFileArray)
            _folder = folder
            _provider = provider
            _driverVersion = driverVersion
            _driverDate = driverDate
            _expectedDriverFileCount = driverFileArray.Length
            _disposeDriverFilesOnDispose = disposeDriverFilesOnDispose
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = False
        End Sub
        ''' <summary>
        ''' Creates a DriverPackage by the passed directory and searches for Inf-Files
        ''' </summary>
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal dirInfo As System.IO.DirectoryInfo)
            MyBase.New(deviceManager)
            Dim infFiles(), infcount As String
            ' GetFiles with no pattern lists only the top level of the folder. The filter below
            ' keeps names ending in ".INF" in any case, so subfolders are not searched.
            infFiles = System.IO.Directory.GetFiles(dirInfo.FullName)
            Dim infList As New List(Of String)
            For Each infcount In infFiles
                If infcount.ToUpper.EndsWith(".INF") Then
                    infList.Add(infcount)
                End If
            Next
            For Each infFileFullpath In infList
                _driverFiles.Add(New DriverFile(infFileFullpath, Me.DeviceManager))
            Next
            extractInfoFromDriverFileArray(_driverFiles.ToArray)
            _disposeDriverFilesOnDispose = True
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = False
        End Sub
        ''' <summary>
        ''' Setup package from a text file of "KEY=path" lines. Paths under the key for the current
        ''' OS and bit are read first. If none exist on disk, the bit-only key from curOP(Unkwn) is
        ''' tried, so a file can give one fallback list for all OS versions.
        ''' </summary>
        Public Sub New(ByVal deviceManager As INTERFACEs.IDeviceManager, ByVal file As String)
            MyBase.New(deviceManager)

            ' this txt with its PAths node is a setupDrivers package
            _setupPackageFullFilename = file
            _setupPackageFolder = IO.Path.GetDirectoryName(file)
            Dim op = curOP(Common.DeviceManager.Properties.DeviceManger.OP)
            Dim infFiles As List(Of String) = getFilesFromTxt(op, file)
            If infFiles.Count = 0 Then
                Dim correctedOPForXpOnVistaBug = curOP(Enums.OperationSystemType.Unkwn)
                infFiles = getFilesFromTxt(correctedOPForXpOnVistaBug, file)
            End If
            For Each infFile In infFiles
                _driverFiles.Add(New DriverFile(infFile, Me.DeviceManager))
            Next

            extractInfoFromDriverFileArray(_driverFiles.ToArray)
            _disposeDriverFilesOnDispose = True
            _baseCreated = True
            createAndSetToolContextMenuNEW()
            createAndAddSupportedNotifyArrayNEW()
            _isEmpty = False
        End Sub
        ''' <summary>
        ''' Returns True only when the text names a bit marker that matches the process bit. If both
        ''' markers appear the x64 test decides, and with neither marker the default False is
        ''' returned.
        ''' </summary>
        Private Function isValid(ByVal sLeft As String) As Boolean
            If sLeft.ToUpper.Contains(Common.DeviceManager.Strings.DeviceManger.String_x86.ToUpper) Then
                isValid = Common.DeviceManager.Properties.DeviceManger.Bit = Enums.OperationSystemBitType.x86
            End If
            If sLeft.ToUpper.Contains(Common.DeviceManager.Strings.DeviceManger.String_x64.ToUpper) Then
                isValid = Common.DeviceManager.Properties.DeviceManger.Bit = Enums.OperationSystemBitType.x64
            End If
        End Function
        ''' <summary>
        ''' Reads "LEFT=RIGHT" lines. Blank lines, lines starting with "//", lines without "=" and
        ''' lines with more than one "=" are skipped. LEFT must equal targetOP ignoring case. For
        ''' example, with targetOP "&lt;os&gt;_&lt;bit&gt;", the line
        ''' "&lt;os&gt;_&lt;bit&gt;=.\sub\a.inf" adds the file's folder path plus "sub\a.inf" if
        ''' that file exists.
        ''' </summary>
        Private Function getFilesFromTxt(ByVal targetOP As String, ByVal file As String) As List(Of String)
            Dim infFiles As New List(Of String)
            Using sr As New IO.StreamReader(file)
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    Select Case line
                        Case Nothing, String.Empty
                        Case Else
                            If line.StartsWith("//") Then Continue While
                            If Not line.Contains("=") Then Continue While
                            ' Split on "=" gives three or more parts when a path itself contains
                            ' "=", and such lines are dropped by the length check.
                            Dim split = line.Split("=")
                            If split.Length <> 2 Then Continue While
                            Dim sLeft = split(0) ' mapping info: operation system & bit 
                            If sLeft.ToUpper <> targetOP.ToUpper Then Continue While
                            Dim sRight = split(1) ' target infFile 

                            ' Every ".\" anywhere in the path is replaced, not just a leading one,
                            ' so relative entries resolve against the setup file's folder rather
                            ' than the current directory.
                            sRight = sRight.Replace(".\", DirectoryEx.CcDir(IO.Path.GetDirectoryName(file)))
                            ' Missing files are dropped quietly, which makes the caller's Count =
                            ' 0 test mean "no usable INF for this key".
                            If IO.File.Exists(sRight) Then
                                infFiles.Add(sRight) ' old .\ is removed by replace
                            End If
                    End Select
                End While
            End Using
            Return infFiles
        End Function
        ''' <summary>
        ''' Builds the lookup key "{OS}_{bit}" from the OS string and the process bit string. For an
        ''' OS not listed (the Else branch) the key is only the bit string. When the bit is neither
        ''' x86 nor x64, the result is Nothing.
        ''' </summary>
        Private Function curOP(ByVal op As Enums.OperationSystemType) As String
            Dim f = "{0}_{1}"
            Dim curOPString As String = Nothing
            Select Case op
                Case Enums.OperationSystemType.WinXP
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_XP, Common.DeviceManager.Strings.DeviceManger.String_x86)
                        Case Enums.OperationSystemBitType.x64 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_XP, Common.DeviceManager.Strings.DeviceManger.String_x64)
                    End Select
                Case Enums.OperationSystemType.Vista
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_VISTA, Common.DeviceManager.Strings.DeviceManger.String_x86)
                        Case Enums.OperationSystemBitType.x64 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_VISTA, Common.DeviceManager.Strings.DeviceManger.String_x64)
                    End Select
                Case Enums.OperationSystemType.Wind7
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W7, Common.DeviceManager.Strings.DeviceManger.String_x86)
                        Case Enums.OperationSystemBitType.x64 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W7, Common.DeviceManager.Strings.DeviceManger.String_x64)
                    End Select
                Case Enums.OperationSystemType.win8
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W8, Common.DeviceManager.Strings.DeviceManger.String_x86)
                        Case Enums.OperationSystemBitType.x64 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W8, Common.DeviceManager.Strings.DeviceManger.String_x64)
                    End Select
                Case Enums.OperationSystemType.win10
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W10, Common.DeviceManager.Strings.DeviceManger.String_x86)
                        Case Enums.OperationSystemBitType.x64 : curOPString = String.Format(f, Common.DeviceManager.Strings.DeviceManger.String_OS_W10, Common.DeviceManager.Strings.DeviceManger.String_x64)
                    End Select
                Case Else
                    Select Case Common.DeviceManager.Properties.DeviceManger.Bit
                        Case Enums.OperationSystemBitType.x86 : curOPString = Common.DeviceManager.Strings.DeviceManger.String_x86
                        Case Enums.OperationSystemBitType.x64 : curOPString = Common.DeviceManager.Strings.DeviceManger.String_x64
                    End Select
            End Select
            Return curOPString
        End Function
#End Region

#Region "Create Info"
        ''' <summary>
        ''' The checks test the passed object's files, but the Select uses this package's own files.
        ''' One file shows a single-driver screen for it; two or more show the package screen built
        ''' from Obj.
        ''' </summary>
        Protected Overrides Function createInfoScreen(Obj As Object) As TInfoScreen
            If DirectCast(Obj, INTERFACEs.IDriverPackage).DriverFiles Is Nothing Then Return Nothing
            If DirectCast(Obj, INTERFACEs.IDriverPackage).DriverFiles.Count = 0 Then Return Nothing
            Select Case DriverFiles.Count
                Case 0 : Return Nothing
                Case 1 : Return New DriverInfoScreen(DriverFiles(0))
                Case Else : Return New DriverPackageInfoScreen(DirectCast(Obj, INTERFACEs.IDriverPackage))
            End Select
        End Function
#End Region

#Region "Create Tool"
        ''' <summary>
        ''' Setup wins over OEM when both could apply; a package that is neither, including an empty
        ''' one, gets no menu.
        ''' </summary>
        Protected Overrides Function createToolContextMenu() As ToolContextMenuBase
            If _baseCreated = False Then Return Nothing
            If IsSetupPackage Then
                Return New ToolContextMenuDeviceManager__DriverPackage__setup(Me)
            ElseIf IsOemPackage Then
                Return New ToolContextMenuDeviceManager__DriverPackage__installed(Me)
            Else
                Return Nothing
            End If
        End Function
#End Region

#Region "Refresh Base Infos"
        ''' <summary>
        ''' Only the first file supplies folder, provider, version, date and VID; the others are not
        ''' checked here (ProviderOrVersionOrDateMismatched does that). An empty array leaves those
        ''' fields unchanged and sets the expected count to 0.
        ''' </summary>
        Protected Sub extractInfoFromDriverFileArray(ByVal driverFileArray() As INTERFACEs.IDriverFile)
            For Each df As INTERFACEs.IDriverFile In driverFileArray
                _folder = IO.Path.GetDirectoryName(df.infFilefullname)
                _provider = df.Provider
                _driverVersion = df.DriverVersion
                _driverDate = df.DriverDate
                _vID = df.VID
                Exit For
            Next
            _expectedDriverFileCount = driverFileArray.Length
        End Sub
#End Region

#Region "Disposing"
        ''' <summary>
        ''' Dispose all Driverfiles and all references after dispose a DriverPackage
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                MyBase.Dispose(disposing)
                ' Files passed in by a caller with disposeDriverFilesOnDispose False are left
                ' alive for their owner.
                If _disposeDriverFilesOnDispose = True AndAlso DriverFiles Is Nothing = False Then
                    For Each df In DriverFiles
                        If df Is Nothing = False Then df.Dispose()
                    Next
                End If
                _driverDate = Nothing
                If _driverFiles Is Nothing = False Then _driverFiles.Clear()
                _driverFiles = Nothing
                _driverVersion = Nothing
                _folder = Nothing
                _provider = Nothing
                If _equivalentDriverPackages IsNot Nothing Then _equivalentDriverPackages.Clear()
                _equivalentDriverPackages = Nothing
                If _helper__installedUsbDevices IsNot Nothing Then _helper__installedUsbDevices.Clear()
                _helper__installedUsbDevices = Nothing
            Catch ex As Exception
                ' hide error for multiple disposing
            End Try
        End Sub
#End Region

#Region "Commands"
        ''' <summary>
        ''' Removes only the files that report Installed and merges each DPInst result into one
        ''' response. If no file is installed, an empty list is merged.
        ''' </summary>
        Public Overridable Function DPInstRemoveDriverPackage() As Structures.ExeResponse Implements INTERFACEs.IDriverPackage.DPInstRemoveDriverPackage
            Dim res As New Structures.ExeResponse
            Dim responseList As New List(Of Structures.ExeResponse)
            Dim driverfileList As New List(Of INTERFACEs.IDriverFile)
            ' The loop runs over a copy, so a change to DriverFiles during a removal cannot break
            ' the enumeration.
            driverfileList.AddRange(DriverFiles)
            For Each df In driverfileList
                If df.Installed Then
                    res = df.DPInstRemoveDriverFile
                    responseList.Add(res)
                End If
            Next
            Return Common.DeviceManager.Functions.DeviceManger.getResponseFromResponses(responseList, False, Enums.ExeWrapperType.DPInst)
        End Function
        ''' <summary>
        ''' DPInst is one wrapper shared through DeviceManager. Its _T is pointed at this package
        ''' before RunCommand, so the order matters and DPInst must be an ExeWrapper for the cast.
        ''' </summary>
        Public Overridable Function DPInstInstallDriverPackage() As Structures.ExeResponse Implements INTERFACEs.IDriverPackage.DPInstInstallDriverPackage
            CType(DeviceManager.DPInst, ExeWrapper)._T = Me
            Return DeviceManager.DPInst.RunCommand(Enums.ExeDPInstCommand.Install, Argument(Enums.ExeDPInstCommand.Install))
        End Function
#End Region

#Region "Refresh Notifies"
        ''' <summary>
        ''' Only delegates to the base.
        ''' </summary>
        Protected Overrides Sub RefreshNotifies(ByRef previousNotifyFound As Boolean)
            MyBase.RefreshNotifies(previousNotifyFound)
        End Sub
#End Region

#Region "Refresh Properties"
        ''' <summary>
        ''' Base properties are refreshed first; the current equivalents list is then passed in and
        ''' replaced by the result.
        ''' </summary>
        Protected Friend Overrides Sub RefreshProperties()
            MyBase.RefreshProperties()
            _equivalentDriverPackages = Common.DeviceManager.Functions.DeviceManger.GetEquivalentDriverPackages(Me, _equivalentDriverPackages)
        End Sub
#End Region

#Region "INTERFACE Properties Read"
        ''' <summary>
        ''' Multiple drivers
        ''' </summary>
        Public ReadOnly Property DriverFiles As List(Of INTERFACEs.IDriverFile) Implements INTERFACEs.IDriverPackage.DriverFiles
            Get
                Return _driverFiles
            End Get
        End Property
        Public ReadOnly Property Provider As String Implements INTERFACEs.IDriverPackage.Provider
            Get
                Return _provider
            End Get
        End Property
        Public ReadOnly Property Folder As String Implements INTERFACEs.IDriverPackage.Folder
            Get
                Return _folder
            End Get
        End Property
        Public ReadOnly Property SetupPackageFolder As String Implements INTERFACEs.IDriverPackage.SetupPackageFolder
            Get
                Return _setupPackageFolder
            End Get
        End Property
        Public ReadOnly Property SetupPackageFullFilename As String Implements INTERFACEs.IDriverPackage.SetupPackageFullFilename
            Get
                Return _setupPackageFullFilename
            End Get
        End Property
        Public ReadOnly Property DriverDate As Date Implements INTERFACEs.IDriverPackage.DriverDate
            Get
                Return _driverDate
            End Get
        End Property
        Public ReadOnly Property DriverVersion As Version Implements INTERFACEs.IDriverPackage.DriverVersion
            Get
                Return _driverVersion
            End Get
        End Property
        Public Overridable ReadOnly Property VID As String Implements INTERFACEs.IDriverPackage.VID
            Get
                Return _vID
            End Get
        End Property
        ''' <summary>
        ''' True when any PID of any driver file equals pID ignoring case; null PID entries are
        ''' skipped.
        ''' </summary>
        Public Overridable Function PIDsupported(ByVal pID As String) As Boolean Implements INTERFACEs.IDriverPackage.PIDsupported
            For Each df In DriverFiles
                For Each dfPID In df.PIDs
                    If dfPID Is Nothing = False Then
                        If dfPID.ToUpper = pID.ToUpper Then Return True
                    End If
                Next
            Next
            Return False
        End Function
        Public Overrides ReadOnly Property IsTemplate As Boolean
            Get
                Return _isTemplate
            End Get
        End Property
        ''' <summary>
        ''' Shadows the base member, so code holding a base reference may read a different value.
        ''' Here a package counts as empty when it is disposed or disposing, or when its file list
        ''' is null or has no entries.
        ''' </summary>
        Public Overridable Shadows ReadOnly Property IsEmpty As Boolean Implements INTERFACEs.IDriverPackage.IsEmpty
            Get
                If IsDisposed OrElse IsDisposing Then Return True
                Return DriverFiles Is Nothing OrElse DriverFiles.Count = 0
            End Get
        End Property
        ''' <summary>
        ''' An empty package counts as setup only if its setup text file still exists; otherwise the
        ''' first driver file's IsSetupFile decides.
        ''' </summary>
        Public Overridable ReadOnly Property IsSetupPackage As Boolean Implements INTERFACEs.IDriverPackage.IsSetupPackage
            Get
                If IsEmpty Then
                    Return IO.File.Exists(SetupPackageFullFilename)
                Else
                    For Each df In DriverFiles
                        Return df.IsSetupFile
                    Next
                End If
            End Get
        End Property
        ''' <summary>
        ''' Collects USB devices from every driver file, keeping one entry per device using Contains
        ''' equality. The returned list is the shared buffer, so callers should copy it if they need
        ''' it after the next read.
        ''' </summary>
        Public Overridable ReadOnly Property InstalledUsbDevicesByThisDriverPackage As List(Of INTERFACEs.IUSB) Implements INTERFACEs.IDriverPackage.InstalledUsbDevicesByThisDriverPackage
            Get
                _helper__installedUsbDevices.Clear()
                If IsEmpty Then Return _helper__installedUsbDevices
                For Each df In DriverFiles
                    For Each usb In df.InstalledUsbDevicesByThisDriverFile
                        If _helper__installedUsbDevices.Contains(usb) = False Then _helper__installedUsbDevices.Add(usb)
                    Next
                Next
                Return _helper__installedUsbDevices
            End Get
        End Property
        ''' <summary>
        ''' Read from the first driver file only; False for an empty package.
        ''' </summary>
        Public Overridable ReadOnly Property IsOemAndCanBeFoundInSetupDrivers As Boolean Implements INTERFACEs.IDriverPackage.IsOemAndCanBeFoundInSetupDrivers
            Get
                If IsEmpty Then Return False
                For Each item In DriverFiles
                    Return item.IsOemAndCanBeFoundInSetupDrivers
                Next
            End Get
        End Property
        ''' <summary>
        ''' Filled by RefreshProperties from GetEquivalentDriverPackages; empty until the first
        ''' refresh.
        ''' </summary>
        Private _equivalentDriverPackages As New List(Of INTERFACEs.IDriverPackage)
        Public Overridable ReadOnly Property EquivalentDriverPackages As List(Of INTERFACEs.IDriverPackage) Implements INTERFACEs.IDriverPackage.EquivalentDriverPackages
            Get
                Return _equivalentDriverPackages
            End Get
        End Property
        ''' <summary>
        ''' Decided by the first driver file alone, the same way as IsSetupPackage; False for an
        ''' empty package.
        ''' </summary>
        Public Overridable ReadOnly Property IsOemPackage As Boolean Implements INTERFACEs.IDriverPackage.IsOemPackage
            Get
                If IsEmpty Then Return False
                For Each item In DriverFiles
                    Return item.IsOemFile
                Next
            End Get
        End Property
        ''' <summary>
        ''' Compares each neighbouring pair of files; since equality carries through, a difference
        ''' anywhere shows up in some pair. With files A, B, C where only B has another version, the
        ''' first pair already returns True. Any null entry also gives True; zero or one file gives
        ''' False.
        ''' </summary>
        Public Overridable ReadOnly Property ProviderOrVersionOrDateMismatched As Boolean Implements INTERFACEs.IDriverPackage.ProviderOrVersionOrDateMismatched
            Get
                If DriverFiles Is Nothing Then Return False
                If DriverFiles.Count = 1 Then Return False
                For driverFileCount = 0 To DriverFiles.Count - 2
                    Dim left = DriverFiles(driverFileCount + 0)
                    Dim right = DriverFiles(driverFileCount + 1)
                    If left Is Nothing AndAlso right Is Nothing = False Then Return True
                    If left Is Nothing = False AndAlso right Is Nothing Then Return True
                    If left Is Nothing AndAlso right Is Nothing Then Return True
                    If left.Provider <> right.Provider OrElse left.DriverDate <> right.DriverDate OrElse left.DriverVersion <> right.DriverVersion Then Return True
                Next
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Set from the file array length by most constructors, or from the caller or template for
        ''' templates and template-based copies.
        ''' </summary>
        Public Overridable ReadOnly Property ExpectedDriverFileCount As Integer Implements INTERFACEs.IDriverPackage.ExpectedDriverFileCount
            Get
                Return _expectedDriverFileCount
            End Get
        End Property
#End Region

#Region "INTERFACE Properties Read Modified / Helper"
        Public ReadOnly Property DriverDateText As String Implements INTERFACEs.IDriverPackage.DriverDateText
            Get
                Return Common.DeviceManager.Functions.DeviceManger.DriverDateToText(DriverDate)
            End Get
        End Property
        Public ReadOnly Property DriverVersionText As String Implements INTERFACEs.IDriverPackage.DriverVersionText
            Get
                Return Common.DeviceManager.Functions.DeviceManger.DriverVersionToText(DriverVersion)
            End Get
        End Property
        ''' <summary>
        ''' All three must hold: the file count equals the expected count, it is not zero, and every
        ''' file is installed. With 3 expected and 2 found the result is False even if both are
        ''' installed.
        ''' </summary>
        Public Overrides ReadOnly Property Installed As Boolean Implements INTERFACEs.IDriverPackage.Installed
            Get
                If DriverFiles.Count <> ExpectedDriverFileCount Then Return False
                If DriverFiles.Count = 0 Then Return False
                For Each item In DriverFiles
                    If item.Installed = False Then Return False
                Next
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Remove and Install both format the DPInst command template with the package folder;
        ''' without a DeviceManager or DPInst the result is Nothing.
        ''' </summary>
        Public Overridable ReadOnly Property Argument(ByVal command As Enums.ExeDPInstCommand, ByVal ParamArray commandParam() As String) As String Implements INTERFACEs.IDriverPackage.Argument
            Get
                If DeviceManager Is Nothing Then Return Nothing
                If DeviceManager.DPInst Is Nothing Then Return Nothing
                Select Case command
                    Case Enums.ExeDPInstCommand.Remove : Return String.Format(DeviceManager.DPInst.CommandFormattedLine(command), Folder)
                    Case Enums.ExeDPInstCommand.Install : Return String.Format(DeviceManager.DPInst.CommandFormattedLine(command), Folder)
                    Case Else : Return CStr(Common.DeviceManager.Functions.DeviceManger.ThrowNotImplementedException(System.Reflection.MethodBase.GetCurrentMethod.Name))
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Used only when the base gives no tooltip. One file gives "Driver path "...""; several
        ''' give numbered lines such as "2 driver path "..."". Any current-directory prefix is then
        ''' shortened to ".".
        ''' </summary>
        Public Overrides ReadOnly Property ToolTipText As String
            Get
                Dim tipText = MyBase.ToolTipText
                Dim dfCount = 0
                If String.IsNullOrEmpty(tipText) Then
                    For Each item In DriverFiles
                        dfCount += 1
                        If String.IsNullOrEmpty(tipText) = False Then tipText &= vbNewLine
                        If DriverFiles.Count = 1 Then
                            ' Format index {0} is not in this single-file pattern, so dfCount is
                            ' passed but ignored.
                            tipText &= String.Format("Driver path ""{1}""", dfCount, item.infFilefullname)
                        Else
                            tipText &= String.Format("{0} driver path ""{1}""", dfCount, item.infFilefullname)
                        End If
                    Next
                    If tipText IsNot Nothing Then tipText = tipText.Replace(CurDir(), ".")
                End If
                Return tipText
            End Get
        End Property
#End Region

    End Class
End Namespace
