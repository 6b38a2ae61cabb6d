Option Explicit On
Option Infer Off

Imports System.ComponentModel

Namespace DALDATOR.Devices.Forms.Settings

#Region "Events"

  ''' <summary>
  ''' Event Arguments raised by a setting chnage.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerNonUserCode(), DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DevicePresentationSettingChangedEventArgs : Inherits EventArgs

    Private _settingname As SettingName
    Private _settingvalue As Object
    Private _ismenuitemsetting As Boolean

    ''' <summary>
    ''' The values are stored exactly as given; nothing is checked or converted. ismenuitemsetting
    ''' lets handlers tell menu item settings from plain ones.
    ''' </summary>
    Public Sub New(settingname As SettingName, settingvalue As Object, ismenuitemsetting As Boolean)
      _settingname = settingname
      _settingvalue = settingvalue
      _ismenuitemsetting = ismenuitemsetting
    End Sub

    ''' <summary>
    ''' Holds the name of the raised SettingChanged Event
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SettingName As SettingName
      <DebuggerNonUserCode()> Get
        Return _settingname
      End Get
    End Property

    ''' <summary>
    ''' Holds the value of the raised EventSetting Event
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SettingValue As Object
      <DebuggerNonUserCode()> Get
        Return _settingvalue
      End Get
    End Property

    ''' <summary>
    ''' Indicates if the <see cref="SettingName">the setting</see> is MenuItemSettings
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsMenuItemSetting As Boolean
      <DebuggerNonUserCode()> Get
        Return _ismenuitemsetting
      End Get
    End Property


    Public Overrides Function ToString() As String
      Return String.Format("{0}= {1}", SettingName.ToString, SettingValue.ToString)
    End Function

  End Class

#End Region

#Region "DevicePyrSettings"

  ''' <summary>
  ''' Settingsclass for Py.PCPDevice.DevicePresentationSettings.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DevicePyrSettings : Inherits DevicePresentationSettings

    Private _pyrtask As Py.PyrTask
    Private _bshowdialog As Boolean

    ''' <summary>
    ''' Defines that The Manual Pyrometer dialog is expandet at the begining
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _bexpandthelist As Boolean = True
    ''' <summary>
    ''' Defines if the messagebox at the end of the calibration apears or not. Recommended DontShowMsgBoxAgain = Me.ParentControl.Calibration.HasErrorOccured
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _bdontshowmsgboxagain As Boolean = False
    ''' <summary>
    ''' Defines the dialog bounds in the pyr dialog to show the same position at every time
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _dialogbounds As New Rectangle

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      ' bShowdialog stays False, which equals the field default, so its setter raises no event
      ' here.
      Me.New(Nothing, False)
    End Sub

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(pyrtask As Py.PyrTask, bShowdialog As Boolean)
      ' Both values go through the property setters, so an argument that differs from the field
      ' default raises SettingChanged during construction.
      Me.PyrTask = pyrtask
      Me.bShowdialog = bShowdialog
    End Sub

    ''' <summary>
    ''' Gets or sets the pyrometer select task.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PyrTask As Py.PyrTask
      <DebuggerNonUserCode()> Get
        Return _pyrtask
      End Get
      Set(value As Py.PyrTask)
        ' Every setter in these classes raises its event only when the new value differs from the
        ' stored one. Assigning the same value is silent.
        If _pyrtask <> value Then
          _pyrtask = value
          RaiseSettingChanged(SettingName.PyrTask, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets if the pyr dialog is shown. Readonly true open the dialog readonly.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property bShowdialog As Boolean
      <DebuggerNonUserCode()> Get
        Return _bshowdialog
      End Get
      Set(value As Boolean)
        If _bshowdialog <> value Then
          _bshowdialog = value
          RaiseSettingChanged(SettingName.bShowdialog, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Defines that The Manual Pyrometer dialog is expandet at the begining
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property bExpandTheList As Boolean
      <DebuggerNonUserCode()> Get
        ' The backing field is Shared, so every DevicePyrSettings instance sees the same value.
        ' Only the instance whose setter ran raises SettingChanged, so handlers on other instances
        ' are not told of the change.
        Return _bexpandthelist
      End Get
      Set(value As Boolean)
        If _bexpandthelist <> value Then
          _bexpandthelist = value
          RaiseSettingChanged(SettingName.bExpandTheList, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Defines if the messagebox at the end of the calibration apears or not. Recommended DontShowMsgBoxAgain = Me.ParentControl.Calibration.HasErrorOccured
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property bDontShowMsgBoxAgain As Boolean
      <DebuggerNonUserCode()> Get
        ' Shared backing field: the value is common to all instances, and only the changing
        ' instance raises the event.
        Return _bdontshowmsgboxagain
      End Get
      Set(value As Boolean)
        If _bdontshowmsgboxagain <> value Then
          _bdontshowmsgboxagain = value
          RaiseSettingChanged(SettingName.bDontShowMsgBoxAgain, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Defines the dialog bounds in the pyr dialog to show the same position at every time
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property DialogBounds As Rectangle
      <DebuggerNonUserCode()> Get
        ' Shared backing field: the same bounds are returned by every instance. Rectangle is
        ' compared by value, so setting equal bounds raises nothing.
        Return _dialogbounds
      End Get
      Set(value As Rectangle)
        If _dialogbounds <> value Then
          _dialogbounds = value
          RaiseSettingChanged(SettingName.DialogBounds, value, False)
        End If
      End Set
    End Property

  End Class

#End Region

#Region "DeviceParameterContainerSettings"

  ''' <summary>
  ''' Settingsclass for Py.PCPDevice.DeviceParameterContainerTool.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DeviceParameterContainerSettings : Inherits DevicePresentationSettings

    Private _showoption As DeviceParameterContainerToolShowOption
    Private _insertcontrolmode As DeviceContainerHostInsertControlMode

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      Me.New(DeviceParameterContainerToolShowOption.Template)
    End Sub

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(showopt As DeviceParameterContainerToolShowOption)
      ' The value is assigned through the setter, so a change event is raised when showopt differs
      ' from the field default.
      ShowOption = showopt
    End Sub

    ''' <summary>
    ''' Gets or sets the visibility of the <see cref="DeviceParameterContainerTool">DeviceParameterTreeContainer</see> Template. Is template shown.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property ShowOption As DeviceParameterContainerToolShowOption
      <DebuggerNonUserCode()> Get
        Return _showoption
      End Get
      Set(value As DeviceParameterContainerToolShowOption)
        If _showoption <> value Then
          _showoption = value
          RaiseSettingChanged(SettingName.ParamContainerShowOption, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the visibility of the Insert and Delete <see cref="DeviceParameterContainerTool">DeviceParameterTreeContainer</see> Button Template.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property InsertControlMode As DeviceContainerHostInsertControlMode
      <DebuggerNonUserCode()> Get
        Return _insertcontrolmode
      End Get
      Set(value As DeviceContainerHostInsertControlMode)
        If _insertcontrolmode <> value Then
          _insertcontrolmode = value
          RaiseSettingChanged(SettingName.InsertControlMode, value, False)
        End If
      End Set
    End Property

  End Class

#End Region

#Region "DeviceParameterListSettings"

  ''' <summary>
  ''' Settingsclass for Py.PCPDevice.DeviceParameterListTool.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerNonUserCode(), DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DeviceParameterListSettings : Inherits DevicePresentationSettings


    Private _showoption As DeviceParameterListToolShowOption

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      ' The value is assigned through the setter, so a change event is raised when
      ' SupportedParameters differs from the enum's default.
      ShowOption = DeviceParameterListToolShowOption.SupportedParameters
    End Sub

    ''' <summary>
    ''' Gets or sets the visibility of the <see cref="DeviceParameterListTool">DeviceParameterList</see> Template. Is template shown.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property ShowOption As DeviceParameterListToolShowOption
      <DebuggerNonUserCode()> Get
        Return _showoption
      End Get
      Set(value As DeviceParameterListToolShowOption)
        If _showoption <> value Then
          _showoption = value
          RaiseSettingChanged(SettingName.ParamListShowOption, value, False)
        End If
      End Set
    End Property

  End Class

#End Region

#Region "DeviceListSettings"

  ''' <summary>
  ''' Settingsclass for Py.PCPDevice.DeviceListTool.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DeviceListSettings : Inherits DevicePresentationSettings

    Private _checkboxes As Boolean
    Private _sortbyport As Boolean
    Private _shownodetooltips As Boolean
    Private _showoption As DeviceListShowOption
    Private _readparametervalue As Boolean
    Private _menustrip As MenuStrip.DeviceListMenuStripContext
    ''' <summary>
    ''' The menu item visibility flags start as True; neither constructor changes them.
    ''' </summary>
    Private _menuitemcheckboxesvisible As Boolean = True
    Private _menuitemsortbyportvisible As Boolean = True
    Private _menuitemshowonlymeasurableparametersvisible As Boolean = True
    Private _menuitemexpandallvisible As Boolean = True
    Private _menuitemcheckallvisible As Boolean = True

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      ' Only ShowNodeToolTips is turned on here. CheckBoxes, SortByPort and ReadParameterValue
      ' stay False, and ShowOption keeps the enum's default.
      ShowNodeToolTips = True
    End Sub

    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(checkboxes As Boolean, sortbyport As Boolean, shownodetooltips As Boolean, readparametervalue As Boolean,
                   showoption As DeviceListShowOption)
      ' Each argument raises its change event only if it differs from the field default (False, or
      ' the enum's default for ShowOption). The menu item visibility flags keep their initial
      ' True.
      Me.CheckBoxes = checkboxes
      Me.SortByPort = sortbyport
      Me.ShowNodeToolTips = shownodetooltips
      Me.ReadParameterValue = readparametervalue
      Me.ShowOption = showoption
    End Sub

    Public Overridable Property CheckBoxes As Boolean
      <DebuggerNonUserCode()> Get
        Return _checkboxes
      End Get
      Set(value As Boolean)
        If _checkboxes <> value Then
          _checkboxes = value
          RaiseSettingChanged(SettingName.ListCheckBoxes, value, False)
        End If
      End Set
    End Property

    Public Overridable Property SortByPort As Boolean
      <DebuggerNonUserCode()> Get
        Return _sortbyport
      End Get
      Set(value As Boolean)
        If _sortbyport <> value Then
          _sortbyport = value
          RaiseSettingChanged(SettingName.ListSortByPort, value, False)
        End If
      End Set
    End Property

    Public Overridable Property ShowNodeToolTips As Boolean
      <DebuggerNonUserCode()> Get
        Return _shownodetooltips
      End Get
      Set(value As Boolean)
        If _shownodetooltips <> value Then
          _shownodetooltips = value
          RaiseSettingChanged(SettingName.ListShowNodeToolTips, value, False)
        End If
      End Set
    End Property

    Public Overridable Property ShowOption As DeviceListShowOption
      <DebuggerNonUserCode()> Get
        Return _showoption
      End Get
      Set(value As DeviceListShowOption)
        If _showoption <> value Then
          _showoption = value
          RaiseSettingChanged(SettingName.ListShowOption, value, False)
        End If
      End Set
    End Property

    Public Overridable Property ReadParameterValue As Boolean
      <DebuggerNonUserCode()> Get
        Return _readparametervalue
      End Get
      Set(value As Boolean)
        If _readparametervalue <> value Then
          _readparametervalue = value
          RaiseSettingChanged(SettingName.ListReadParameterValue, value, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds the <see cref="DeviceListMenuStripContext">MenuStrip</see> the Operator gets when right clicking a <see cref="DeviceListNode"></see>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Friend Overridable Property MenuStrip As MenuStrip.DeviceListMenuStripContext
      <DebuggerNonUserCode()> Get
        Return _menustrip
      End Get
      Set(value As MenuStrip.DeviceListMenuStripContext)
        ' This is a reference comparison, so assigning the same strip instance again neither
        ' re-hooks the parent nor raises the event.
        If _menustrip IsNot value Then
          _menustrip = value

          ' value must not be Nothing, because its Parent is read right after the field is
          ' assigned. The parent's ContextMenuStrip is only reassigned when it does not already
          ' hold this strip.
          If _menustrip.Parent IsNot Nothing AndAlso _menustrip IsNot _menustrip.Parent.ContextMenuStrip Then
            _menustrip.Parent.ContextMenuStrip = value
          End If

          RaiseMenuItemSettingChanged(SettingName.ListMenuStrip, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds if the CheckBoxes menuitem can be shown.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Public Overridable Property MenuItemCheckBoxesVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _menuitemcheckboxesvisible
      End Get
      Set(value As Boolean)
        If _menuitemcheckboxesvisible <> value Then
          _menuitemcheckboxesvisible = value
          RaiseMenuItemSettingChanged(SettingName.ListMenuItemCheckBoxesVisible, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds if the SortByPort menuitem can be shown.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Public Overridable Property MenuItemSortByPortVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _menuitemsortbyportvisible
      End Get
      Set(value As Boolean)
        If _menuitemsortbyportvisible <> value Then
          _menuitemsortbyportvisible = value
          RaiseMenuItemSettingChanged(SettingName.ListMenuItemSortByPortVisible, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds if the ShowOnlyMeasurableParameters menuitem can be shown.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Public Overridable Property MenuItemShowOnlyMeasurableParametersVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _menuitemshowonlymeasurableparametersvisible
      End Get
      Set(value As Boolean)
        If _menuitemshowonlymeasurableparametersvisible <> value Then
          _menuitemshowonlymeasurableparametersvisible = value
          RaiseMenuItemSettingChanged(SettingName.ListMenuItemShowOnlyMeasurableParametersVisible, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds if the ExpandAll menuitem can be shown.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Public Overridable Property MenuItemExpandAllVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _menuitemexpandallvisible
      End Get
      Set(value As Boolean)
        If _menuitemexpandallvisible <> value Then
          _menuitemexpandallvisible = value
          RaiseMenuItemSettingChanged(SettingName.ListMenuItemExpandAllVisible, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds if the CheckAll menuitem can be shown.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DefaultValue("True")>
    Public Overridable Property MenuItemCheckAllVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _menuitemcheckallvisible
      End Get
      Set(value As Boolean)
        If _menuitemcheckallvisible <> value Then
          _menuitemcheckallvisible = value
          RaiseMenuItemSettingChanged(SettingName.ListMenuItemCheckAllVisible, value)
        End If
      End Set
    End Property

    Public Overrides Sub LoadBeginFromStream(e As FileStreamLoadBeginEventArgs)
      MyBase.LoadBeginFromStream(e)

      ' SortByPort is read in the begin phase of loading, not in LoadFromStream. e must actually
      ' be a DALDATOR.Devices.FileStreamLoadEventArgs, otherwise DirectCast throws InvalidCastException.
      ' The key must match the one written in SaveToStream; for example, a StreamingKey of "List1"
      ' gives "List1_SortByPort".
      SortByPort = CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_SortByPort", StreamingKey), SortByPort), Boolean)
    End Sub

    Public Overrides Sub SaveToStream(e As DALDATOR.Devices.FileStreamSaveEventArgs)
      MyBase.SaveToStream(e)

      ' SortByPort is the only list setting this class itself writes to the stream. CheckBoxes,
      ' ShowOption, tooltips and the menu item flags are not saved here.
      e.Save(String.Format("{0}_SortByPort", StreamingKey), SortByPort)
    End Sub

  End Class

#End Region

#Region "DeviceParameterThresholdSettings"

  ''' <summary>
  ''' Settingsclass for Py.PCPDevice.DeviceParameterThresholdController.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Class DeviceParameterThresholdSettings : Inherits DeviceParameterSettings

    ''' <summary>
    ''' Set only in LoadFromStream; see the rule there.
    ''' </summary>
    Friend LoadedFromFile As Boolean = False
    Private _thresholdhot As Integer
    Private _thresholdcold As Integer
    Private _thresholdhothyst As Integer
    Private _thresholdcoldhyst As Integer
    Private _thresholdselectcolorpaletteindex As Integer

    Public Const DefaultThresholdHysteresis As Single = 1


    ''' <summary>
    ''' Initializes a new instance.
    ''' </summary>
    ''' <param name="presentedparameter"></param>
    ''' <param name="presentedparameterproperty"></param>
    ''' <param name="daq"></param>
    ''' <param name="masked">Indicates to interpret the <paramref name="presentedparameter"></paramref> as maskname.</param>
    ''' <param name="showpresentedinfo"></param>
    ''' <remarks></remarks>
    Public Sub New(presentedparameter As String, presentedparameterproperty As API.Parameter.Parameter.ParameterProperty, daq As Boolean, masked As Boolean,
                   showpresentedinfo As Boolean)
      MyBase.New(presentedparameter, presentedparameterproperty, daq, masked, showpresentedinfo)
      ' Both hysteresis values start at 1 while the hot and cold values stay 0. Because 1 differs
      ' from the field default 0, both setters raise a change event during construction.
      ThresholdUserHotHyst = DefaultThresholdHysteresis
      ThresholdUserCldHyst = DefaultThresholdHysteresis
    End Sub


    Public Overridable Property ThresholdUserHotValue As Integer
      <DebuggerNonUserCode()> Get
        Return _thresholdhot
      End Get
      Set(value As Integer)
        If _thresholdhot <> value Then
          _thresholdhot = value
          RaiseMenuItemSettingChanged(SettingName.ThresholdHot, value)
        End If
      End Set
    End Property

    Public Overridable Property ThresholdUserCldValue As Integer
      <DebuggerNonUserCode()> Get
        Return _thresholdcold
      End Get
      Set(value As Integer)
        If _thresholdcold <> value Then
          _thresholdcold = value
          RaiseMenuItemSettingChanged(SettingName.ThresholdCld, value)
        End If
      End Set
    End Property

    Public Overridable Property ThresholdUserHotHyst As Integer
      <DebuggerNonUserCode()> Get
        Return _thresholdhothyst
      End Get
      Set(value As Integer)
        If _thresholdhothyst <> value Then
          _thresholdhothyst = value
          RaiseMenuItemSettingChanged(SettingName.ThresholdHotHyst, value)
        End If
      End Set
    End Property

    Public Overridable Property ThresholdUserCldHyst As Integer
      <DebuggerNonUserCode()> Get
        Return _thresholdcoldhyst
      End Get
      Set(value As Integer)
        If _thresholdcoldhyst <> value Then
          _thresholdcoldhyst = value
          RaiseMenuItemSettingChanged(SettingName.ThresholdCldHyst, value)
        End If
      End Set
    End Property

    Public Overridable Property ThresholdSelectColorPaletteIndex As Integer
      <DebuggerNonUserCode()> Get
        Return _thresholdselectcolorpaletteindex
      End Get
      Set(value As Integer)
        If _thresholdselectcolorpaletteindex <> value Then
          _thresholdselectcolorpaletteindex = value
          RaiseMenuItemSettingChanged(SettingName.ThresholdSelectColorPaletteIndex, value)
        End If
      End Set
    End Property

    Public Overrides Sub LoadBeginFromStream(e As FileStreamLoadBeginEventArgs)
      MyBase.LoadBeginFromStream(e)

    End Sub

    Public Overrides Sub LoadFromStream(e As FileStreamLoadingEventArgs)
      ' When CanStream is False, neither the base settings nor the thresholds are read, and
      ' LoadedFromFile keeps whatever value it had.
      If Me.CanStream Then
        MyBase.LoadFromStream(e)

        ' Each assignment goes through the property setter, so every value that differs from the
        ' current one raises its own change event during loading. e must be a
        ' DALDATOR.Devices.FileStreamLoadEventArgs for the DirectCast to succeed.
        ThresholdUserHotValue = CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_ThresholdHot", StreamingKey), ThresholdUserHotValue),
                                      Integer)
        ThresholdUserCldValue = CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_ThresholdCold", StreamingKey), ThresholdUserCldValue),
                                      Integer)
        ThresholdUserHotHyst = CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_ThresholdHotHyst", StreamingKey),
                                                                                       ThresholdUserHotHyst), Integer)
        ThresholdUserCldHyst = CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_ThresholdColdHyst", StreamingKey),
                                                                                       ThresholdUserCldHyst), Integer)
        ThresholdSelectColorPaletteIndex =
          CType(DirectCast(e, DALDATOR.Devices.FileStreamLoadEventArgs).Load(String.Format("{0}_ThresholdSelectColorPaletteIndex", StreamingKey),
                                                                  ThresholdSelectColorPaletteIndex), Integer)

        ' LoadedFromFile counts as set only when the loaded hot and cold thresholds differ. For
        ' example, hot 80 and cold 20 give True, while hot 0 and cold 0 (the values before
        ' anything is set) give False. Equal values read from the stream also give False. This
        ' line must stay after both threshold loads.
        LoadedFromFile = ThresholdUserHotValue <> ThresholdUserCldValue

      End If

    End Sub

    Public Overrides Sub SaveToStream(e As FileStreamSaveEventArgs)
      ' When CanStream is False, nothing is written, not even the base settings.
      If Me.CanStream Then
        MyBase.SaveToStream(e)

        ' The key suffixes here must stay identical to those read in LoadFromStream, including
        ' "Cold" where the properties say "Cld". A key renamed on only one side will no longer
        ' match.
        e.Save(String.Format("{0}_ThresholdHot", StreamingKey), ThresholdUserHotValue)
        e.Save(String.Format("{0}_ThresholdCold", StreamingKey), ThresholdUserCldValue)
        e.Save(String.Format("{0}_ThresholdHotHyst", StreamingKey), ThresholdUserHotHyst)
        e.Save(String.Format("{0}_ThresholdColdHyst", StreamingKey), ThresholdUserCldHyst)
        e.Save(String.Format("{0}_ThresholdSelectColorPaletteIndex", StreamingKey), ThresholdSelectColorPaletteIndex)
      End If
    End Sub

  End Class

#End Region

End Namespace
