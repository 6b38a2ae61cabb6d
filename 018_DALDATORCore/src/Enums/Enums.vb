' Defines the shared enumerations that the device manager core uses to name the commands of the
' external tools and their exit results, the kinds and owners of user notifications, and the keys
' of translated interface text. Command members are single bits, so they fit the Integer command
' parameters of the executable wrappers. Exit-result members are what a decoded tool exit code is
' mapped onto. Translation keys carry explicit, gap-free numbers from 0 upward, so each key keeps
' its number when new members are added at the end.
Namespace Enums

    ''' <summary>
    ''' Every member is a distinct power of two, from 1 up to 2097152 (bit 21), so commands can be
    ''' combined with Or into one Integer and tested with And. For example, Remove Or Update gives
    ''' 130, and 130 And Update is nonzero. All 22 bits together total 4194303, well inside Integer
    ''' range, which matters because IExeWrapper takes commands as Integer.
    ''' </summary>
    Public Enum ExeDevconCommand
        Reboot = 1
        Remove = 2
        Disable = 4
        Enable = 8

        Find = 16
        FindAll = 32
        Install = 64
        Update = 128
        Rescan = 256
        Restart = 512

        Updateni = 1024
        Status = 2048

        Stack = 4096
        Classes = 8192
        Classfilter = 16384
        Sethwid = 32768
        Resources = 65536
        ListClass = 131072
        hwids = 262144
        DriverNodes = 524288
        Driverfiles = 1048576
        Help = 2097152

    End Enum

    ''' <summary>
    ''' The numbers are written out, so each member keeps its value if the list is reordered; None
    ''' is 0, the default of an unset variable of this type.
    ''' </summary>
    Public Enum ExeDevconExitError
        None = 0
        RebootRequired = 1
        Failure = 2
        SyntaxError = 3
    End Enum

    ''' <summary>
    ''' Selects which external tool a wrapper drives; it is read back through IExeWrapper.Type.
    ''' </summary>
    Public Enum ExeWrapperType
        Devcon
        DPInst
    End Enum

    ''' <summary>
    ''' The values of IDeviceManager.OpMode and innerOpMode__4DeviceManager; DeviceManager is 0 and
    ''' therefore the default.
    ''' </summary>
    Public Enum DeviceManagerOpMode
        DeviceManager
        drvInstaller
    End Enum

    ''' <summary>
    ''' Also powers of two, and passed to the Argument properties of driver files and packages.
    ''' Remove shares the value 2 with ExeDevconCommand.Remove, so a bare Integer is only meaningful
    ''' once it is known which wrapper receives it.
    ''' </summary>
    Public Enum ExeDPInstCommand
        Remove = 2
        Install = 4
    End Enum

    ''' <summary>
    ''' Filled in by the ExeDPInstResponse constructor. None stays when the exit code has neither
    ''' the failure bit nor the restart bit, RebootRequired when only the restart bit is set, and
    ''' one of the two Failed members when the failure bit is set.
    ''' </summary>
    Public Enum ExeDPInstExitError
        None
        RebootRequired
        FailedInstalling
        FailedUninstalling
    End Enum

    ''' <summary>
    ''' Cancel is 0, the default of an unset variable of this type, so a result that is never
    ''' assigned reads as Cancel; NextStep is the only negative value.
    ''' </summary>
    Public Enum FindSolutionResult
        NextStep = -1
        Cancel = 0
        Unknown = 1
    End Enum

    ''' <summary>
    ''' The numbers are explicit and run without gaps from 0 to 35; the two members marked Obsolete
    ''' keep their slots 22 and 23, so every later value stays where it was.
    ''' </summary>
    Public Enum TNotify
        Fazit_AdminRightsRequired = 0
        Fazit_RebootRequired = 1
        Fazit_WindowsupdateInstallerIsBusy = 2
        Setup_DriverPackages_NoneFound = 3
        Setup_DriverPackage_PackageMissing = 4
        Setup_DriverPackageMissingInfFilePart = 5
        Setup_DriverPackage_ReadyToInstall = 6
        Setup_EquivalentDriverPackageInUse = 7
        USBs_DriverPackages_ReadyToInstall = 8
        Installed_DriverPackageNotFound = 9
        Installed_DriverPackageInfFilePartNotInstalled = 10
        DriverPackage_DriverPackageUsingDifferentInfFiles = 11
        USB_ReprogramingRequired = 12
        USB_UsbNotFoundOnSystem = 13
        USB_UsbPartsNotInstalled = 14
        USB_TIS_DFGµUSBproNotInstalled = 15
        USB_TIS_IrReceiverNotInstalled = 16
        USB_FTDI_PortNotInstalled = 17
        USB_FTDI_UsbBusNotInstalled = 18
        USB_UsbDriverRegAndOemFileXHasDiffContent = 19
        USB_DRV_OemFileAndRegHasDiffDriverDate = 20
        USB_DRV_OemFileAndRegHasDiffDriverVersion = 21
        <Obsolete("use instead infxNotExists")>
        USB_Inf1NotExists = 22
        <Obsolete("use instead infxNotExists")>
        USB_Inf2NotExists = 23
        USB_UsbDriverInfxNotFound = 24
        usb_UsbUsingDifferentInfDrivers = 25
        USB_DevconErrorCode = 26
        USBs_ReadyToInstall = 27
        USB_DriverUpdateRequired = 28
        USB_UsbDriverUpdateAvailable = 29
        Usb_FTDI_WaitTimeNotSetToMinimum = 30
        USB_FTDI_MinReadTimeoutNotSetToZero = 31
        USB_FTDI_MinWriteTimeoutNotSetToZero = 32
        USB_UsbDeactivated = 33
        USB_UsbPartNotInstalled = 34
        USB_UsbConnectionProblem = 35
    End Enum

    ''' <summary>
    ''' The members have no explicit numbers, so each takes its position from 0 (Fazit is 0,
    ''' USB_DeviceDesc is 7, T is 16). Inserting a member in the middle renumbers every member after
    ''' it, which changes any owner that was stored as a number.
    ''' </summary>
    Public Enum TNotifyOwner
        Fazit
        DRVs__setup

        DRV__setup ' driverpackage
        DRVs__inst

        DRV__inst ' driverpackage
        USBs
        USB

        ' detection of usb
        USB_DeviceDesc
        USB_HARDWARE

        USB_hwProvider
        USB_ID

        USB_Param1
        USB_Param2
        USB_Param3

        ' configuration of usb
        USB_DRIVER
        USB_infx
        T
    End Enum

#Region "Translate"

    ''' <summary>
    ''' Keys for translated interface text, numbered explicitly and contiguously from 0 to 171. Most
    ''' menu entries come as a caption key followed by a matching _ToolTipText key, and a new key
    ''' goes at the end as 172 so that existing numbers are not disturbed.
    ''' </summary>
    Public Enum TranslateDeviceManager

        PC = 0
        FazitDRVs__setup = 1
        FazitDRVs__installed = 2

        DeviceManager = 3

        menu_Test = 4
        menu_Test_ToolTipText = 5
        menu_Notify = 6
        menu_Notify_ToolTipText = 7
        menu_T = 8
        menu_T_ToolTipText = 9
        menu_Tcollection = 10
        menu_Tcollection_ToolTipText = 11

        menu_USB_Disable = 12
        menu_USB_Disable_ToolTipText = 13
        menu_USB_Enable = 14
        menu_USB_Enable_ToolTipText = 15
        menu_USB_Remove = 16
        menu_USB_Remove_ToolTipText = 17
        menu_USB_RemoveDriverPackage = 18
        menu_USB_RemoveDriverPackage_ToolTipText = 19
        menu_USB_RemoveWithDriverPackage = 20
        menu_USB_RemoveWithDriverPackage_ToolTipText = 21
        menu_USB_Restart = 22
        menu_USB_Restart_ToolTipText = 23
        menu_USB_UpdateByBestDriverPackage = 24
        menu_USB_UpdateByBestDriverPackage_ToolTipText = 25
        menu_USB_UpdateByDriverPackage_ToolTipText = 26
        menu_USB_UpdateByFolderBrowserDialog = 27
        menu_USB_UpdateByFolderBrowserDialog_ToolTipText = 28
        menu_USB_UpdateBySupportedDrivers = 29
        menu_USB_UpdateBySupportedDrivers_ToolTipText = 30

        menu_USBs_Remove = 31
        menu_USBs_Remove_ToolTipText = 32
        menu_USBs_UpdateByBestDriverPackage = 33
        menu_USBs_UpdateByBestDriverPackage_ToolTipText = 34

        menu_DriverPackage_install = 35
        menu_DriverPackage_install_ToolTipText = 36
        menu_DriverPackage_remove = 37
        menu_DriverPackage_remove_ToolTipText = 38
        menu_DriverPackage_setup_ShowInExplorer = 39
        menu_DriverPackage_setup_ShowInExplorer_ToolTipText = 40

        Drivers = 41
        DriverPackage = 42
        DriverPackages = 43
        Driver = 44

        menu_DriverPackages_inst_remove = 45
        menu_DriverPackages_inst_remove_ToolTipText = 46

        menu_DriverPackage_setup_AddNewDriverPackage = 47
        menu_DriverPackage_setup_AddNewDriverPackage_ToolTipText = 48
        menu_DriverPackage_setup_delete = 49
        menu_DriverPackage_setup_delete_ToolTipText = 50
        menu_DriverPackage_setup_install = 51
        menu_DriverPackage_setup_install_ToolTipText = 52
        menu_DriverPackages_setup_install = 53
        menu_DriverPackages_setup_install_ToolTipText = 54

        menu_Manager = 55
        menu_Manager_ToolTipText = 56
        menu_Advanced = 57
        menu_Advanced_ToolTipText = 58
        menu_CleanUp = 59
        menu_CleanUp_ToolTipText = 60
        menu_Exit = 61
        menu_Exit_ToolTipText = 62

        menu_FindSolution = 63
        menu_FindSolution_ToolTipText = 64
        menu_Refresh = 65
        menu_Refresh_ToolTipText = 66
        menu_RefreshAuto = 67
        menu_RefreshAuto_ToolTipText = 68
        menu_Rescan = 69
        menu_Rescan_ToolTipText = 70
        menu_ResetComDB = 71
        menu_ResetComDB_ToolTipText = 72

        notify_WindowsupdateInstallerBusy = 73
        notify_AdminRightsRequired = 74
        notify_RebootRequired = 75

        notify_UsbNotFoundOnSystem = 76
        notify_Connect2Uninstall = 77
        notify_UsbNotInstalled = 78
        notify_NoSupportedDriverFound = 79
        notify_UsbPartNotInstalled = 80
        notify_UsbDeactivated = 81
        notify_Refresh2Update = 82

        notify_DriverNotFoundInFolder = 83
        notify_Connect2TroubleShoot = 84

        notify_DiffContentFound = 85
        notify_DiffDriversInUse = 86
        notify_UpdateAvailable = 87
        notify_UpdateAvailable_cur = 88
        notify_UpdateAvailable_new = 89

        notify_FtdiBusNotInstalled = 90
        notify_FtdiPortNotInstalled = 91
        notify_UpdateRecommended = 92
        notify_ReprogramingRequired = 93
        notify_NotSet2Min = 94
        notify_DFGµUSBproNotInstalled = 95
        notify_IrReceiverNotInstalled = 96

        notify_DriverPackageNotFound = 97
        notify_InfFileMissing = 98
        notify_EquivalentDrvFound = 99

        notify_Ready2CoreInst = 100
        notify_Ready2SingleInst = 101

        notify_NoneDrvFound = 102
        notify_Ready2install = 103

        notify_InstalledDrvNotFound = 104
        notify_InfFilePartNotInstalled = 105

        CloseAndTryLater = 106 'Bitte schließen Sie Windows-Update und versuchen Sie es später erneut!
        DeviceManagerMS = 107
        Software = 108
        Help = 109
        DontShowAgain = 110


        tabSummary = 111
        tabDRV__setup = 112
        tabDRV__installed = 113
        tabUSB = 114

        Part = 115

        Hardware = 116
        NotInstalled = 117
        NotItemsFound = 118

        Ok = 119
        Yes = 120
        No = 121
        Cancel = 122
        Retry = 123

        PleaseWait = 124

        Scanning = 125
        ScanningPackages__setup = 126
        ScanningPackages__installed = 127
        ScanningUSB = 128

        SolutionStarted = 129
        Restarting = 130

        Removing = 131
        Enabling = 132
        Disabling = 133
        Updating = 134
        Installing = 135

        Ready = 136
        Wait = 137

        CleanUp = 138
        InstalledPackages = 139

        UsbDevice = 140
        UsbDevices = 141


        Msg_Continue = 142 'msgb_con

        Msg_Disable = 143
        Msg_Update = 144
        Msg_RemoveFromSystem = 145
        Msg_RemoveWithDRV = 146
        Msg_UpdateUsing = 147
        Msg_Uninstall = 148

        Msg_DatabaseReset = 149
        Msg_Delete = 150
        Msg_SuccessfullyBuilt = 151
        Msg_UniqueFilesReq = 152
        Msg_SelectOS = 153 'select os for driverpackage


        ' dialog reply: driver not found
        Dlg_OpenDRV = 154 'dlg_drv lng="Wählen Sie eine Datei aus"
        DRV_Empty = 155
        DRV_NotFound = 156
        Dlg_AddDrv_step1 = 157 'Im folgenden Dialog wählen sie den Ordner aus, der den µUSB-Treiber enthält. 
        Dlg_AddDrv_step2 = 158 'Die Ordnerstruktur wird vom Treiber-Installer benötigt


        drvInstaller = 159
        drvInstaller_ToolTipText = 160

        Install = 161


        UsbDvcsSuccInst = 162
        UsbDvcSuccInst = 163
        UsbDvcsFailedInst = 164
        UsbDvcFailedInst = 165
        ConnectUsbToInstall = 166
        NoConnectedUsbFound2Inst = 167
        InstallingRunning = 168
        Start = 169
        DeselectNotifications = 170

        DirNotFoundBydrvInstaller = 171

    End Enum

    ''' <summary>
    ''' Error is written in brackets because it is a Visual Basic keyword; the values run from 0 to
    ''' 3 in the order shown.
    ''' </summary>
    Public Enum TNotifyType
        [Error]
        Warning
        Info
        Faulty
    End Enum

    ''' <summary>
    ''' NotifyFindSolutionEventArgs.MessageHandled: a solution that showed its own result for all
    ''' installations (the value of True, as the other solutions set it).
    ''' </summary>
    Public Enum MSG_HANDLED
        MH_ALL_INSTALLATIONS = -1
    End Enum

#End Region

End Namespace
