' Declares one enumeration of setting keys, made of plain names with no explicit values or
' attributes.
Namespace DALDATOR.Devices.Forms.Settings
''' <summary>
''' Keys naming individual settings. Values are implicit ordinals from zero, so inserting a member
''' renumbers every later one. For example, DevMax is 4.
''' </summary>
Public Enum SettingName
    ''' <summary>
    ''' This member comes first, so its value is 0. That is also what an unassigned SettingName
    ''' field or variable holds by default in Visual Basic.
    ''' </summary>
    PerformSettingChanged
    bKeepPortOpened
    bAutoSelectSourceObject
    bAutoSelectParameter
    DevMax
    DiscPort
    PortType
    bRefreshSensorCount
    b7Bits
    DiscAdr
    DiscBaud
    ListCheckBoxes
    ListSortByPort
    ListShowNodeToolTips
    ListShowOption
    ListReadParameterValue
    ListMenuStrip
    ListMenuStripVisible
    ListMenuItemCheckBoxesVisible
    ListMenuItemSortByPortVisible
    ListMenuItemShowNodeToolTipsVisible
    ListMenuItemShowOnlyMeasurableParametersVisible
    ListMenuItemExpandAllVisible
    ListMenuItemCheckAllVisible
    ParamPresentedParameter
    ParamPresentedParameterProperty
    ParamMasked
    ParamDaq
    ParamShowPresentedInfo
    ParamListShowOption
    ParamContainerShowOption
    InsertControlMode
    ThresholdCld
    ThresholdCldHyst
    ThresholdHot
    ThresholdHotHyst
    ThresholdSelectColorPaletteIndex
    PyrTask
    bShowdialog
    bExpandTheList
    bDontShowMsgBoxAgain
    DialogBounds
    bForceDiscoverForNullLoadedDeviceCount
    ParentActiveProperty
    CfgFile
    FontHighPercent
    FontLowPercent
    AutoGainControl
    ''' <summary>
    ''' As the last of 49 members, this has value 48. New members appended after it leave all
    ''' existing values unchanged.
    ''' </summary>
    DeviceParameterContainerShowOptionHide
End Enum
End Namespace
