' Holds the options a device tool uses to start a discovery, how it follows its parent, and the
' key under which its settings are streamed. Every setter except Name and Parent compares the old
' and new value, then sets _settingchanged and raises SettingChanged. DiscoverEx reads these
' values and hands them to the DiscoverAsync call of the collection that the tool presents. Copy
' and CreateBackup duplicate values through those setters, so each copied value that differs
' raises the event. DevicePresentationSettingsCast gives typed access to derived settings classes.
Imports DALDATOR.Devices.Forms.Settings
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DALDATOR.Framework.Core.Serialization

Namespace DALDATOR.Devices.Forms.Settings

  ''' <summary>
  ''' Base of the settings of the device tools: how a discovery started from the tool runs, how the
  ''' tool follows its parent, and the streaming of the settings in the configuration file.
  ''' Every setter raises SettingChanged when the value changes.
  ''' </summary>
  <DebuggerDisplay("{ToString}"), TypeConverter(GetType(ExpandableObjectConverter))>
  Public Class DevicePresentationSettings
    Implements System.IDisposable

    ''' <summary>
    ''' The event args carry the setting name, the new value as Object, and whether the setting
    ''' belongs to a menu item. Handlers can use that flag to tell menu-strip changes from discovery
    ''' changes.
    ''' </summary>
    Public Event SettingChanged(sender As Object, e As DevicePresentationSettingChangedEventArgs)
    ''' <summary>
    ''' Set by every change, cleared by the presentation once it let a read through.
    ''' </summary>
    Friend _settingchanged As Boolean
    ''' <summary>
    ''' Nothing in this class assigns this field, and Dispose clears it.
    ''' </summary>
    Friend __presentation As DevicePresentation
    ''' <summary>
    ''' Reset at the begin of every load or save of a configuration file.
    ''' </summary>
    Friend Shared __streamed As Boolean

    Private _bkeepportopened As Boolean
    Private _bautoselectsourceobject As Boolean
    Private _bautoselectparameter As Boolean
    ''' <summary>
    ''' The defaults come from API.Cons.Cons, so a new object, or a backup before Copy runs, starts
    ''' with these values rather than zero or Nothing.
    ''' </summary>
    Private _discdevmax As Integer = API.Cons.Cons.DISC_DEVMAX
    Private _discport As String
    Private _discporttype As API.Port.Port.PORT_TYPE
    ''' <summary>
    ''' Stored as a Boolean, but DiscoverEx passes it to the discovery as 1 or 0.
    ''' </summary>
    Private _brefreshsensorcount As Boolean = True
    Private _b7bits As Boolean
    Private _discadr As String = API.Cons.Cons.DISC_ADR_BROADCAST_STR
    Private _discbaud As Integer = API.Cons.Cons.DISC_BAUD_ALL
    Private _bmenustripvisible As Boolean = True
    Private _parentactivitateproperty As DevicePresentationParentActivateProperty
    Private _name As String
    Private _parent As Object

    ''' <summary>
    ''' CreateBackup builds copies with Activator.CreateInstance on the runtime type, so every
    ''' derived class needs a public parameterless constructor too, or the backup fails with
    ''' MissingMethodException.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Writes the field directly, so construction raises no SettingChanged and leaves
    ''' _settingchanged False.
    ''' </summary>
    Public Sub New(bkeepportopened As Boolean)
      _bkeepportopened = bkeepportopened
    End Sub
    ''' <summary>
    ''' Copy runs through the setters, so _settingchanged becomes True if any copied value differs
    ''' from the field defaults. A Nothing argument fails inside Copy with NullReferenceException.
    ''' </summary>
    Public Sub New(settings As DevicePresentationSettings)
      Copy(settings)
    End Sub

    ''' <summary>
    ''' For example, a base object named "list1" gives "DevicePresentationSettings list1". With no
    ''' key, String.Format prints Nothing as empty text, giving "DevicePresentationSettings " with a
    ''' trailing space.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return String.Format("{0} {1}", Me.GetType().Name, StreamingKey)
    End Function

    ''' <summary>
    ''' The flag is set before the event is raised, so handlers already see _settingchanged as True.
    ''' </summary>
    Protected Overridable Sub RaiseSettingChanged(settingname As SettingName, settingvalue As Object, ismenuitemsetting As Boolean)
      _settingchanged = True
      RaiseEvent SettingChanged(Me, New DevicePresentationSettingChangedEventArgs(settingname, settingvalue, ismenuitemsetting))
    End Sub
    ''' <summary>
    ''' In this class, only bMenuStripVisible reports its change through this path.
    ''' </summary>
    Protected Overridable Sub RaiseMenuItemSettingChanged(settingname As SettingName, settingvalue As Object)
      RaiseSettingChanged(settingname, settingvalue, True)
    End Sub

#Region "Discover"
    Public Overridable Property bKeepPortOpened As Boolean
      <DebuggerNonUserCode()> Get
        Return _bkeepportopened
      End Get
      Set(value As Boolean)
        If _bkeepportopened <> value Then
          _bkeepportopened = value
          RaiseSettingChanged(SettingName.bKeepPortOpened, value, False)
        End If
      End Set
    End Property
    Public Overridable Property bAutoSelectSourceObject As Boolean
      <DebuggerNonUserCode()> Get
        Return _bautoselectsourceobject
      End Get
      Set(value As Boolean)
        If _bautoselectsourceobject <> value Then
          _bautoselectsourceobject = value
          RaiseSettingChanged(SettingName.bAutoSelectSourceObject, value, False)
        End If
      End Set
    End Property
    Public Overridable Property bAutoSelectParameter As Boolean
      <DebuggerNonUserCode()> Get
        Return _bautoselectparameter
      End Get
      Set(value As Boolean)
        If _bautoselectparameter <> value Then
          _bautoselectparameter = value
          RaiseSettingChanged(SettingName.bAutoSelectParameter, value, False)
        End If
      End Set
    End Property
    Public Overridable Property DiscDevMax As Integer
      <DebuggerNonUserCode()> Get
        Return _discdevmax
      End Get
      Set(value As Integer)
        ' Any Integer is stored as it is. The event reports it under SettingName.DevMax, not a
        ' name matching the property.
        If _discdevmax <> value Then
          _discdevmax = value
          RaiseSettingChanged(SettingName.DevMax, value, False)
        End If
      End Set
    End Property
    Public Overridable Property DiscPort As String
      <DebuggerNonUserCode()> Get
        Return _discport
      End Get
      Set(value As String)
        ' VB string comparison treats Nothing and "" as equal, so switching between them stores
        ' nothing and raises no event.
        If _discport <> value Then
          _discport = value
          RaiseSettingChanged(SettingName.DiscPort, value, False)
        End If
      End Set
    End Property
    Public Overridable Property DiscPortType As API.Port.Port.PORT_TYPE
      <DebuggerNonUserCode()> Get
        Return _discporttype
      End Get
      Set(value As API.Port.Port.PORT_TYPE)
        If _discporttype <> value Then
          _discporttype = value
          RaiseSettingChanged(SettingName.PortType, value, False)
        End If
      End Set
    End Property
    Public Overridable Property bRefreshSensorCount As Boolean
      <DebuggerNonUserCode()> Get
        Return _brefreshsensorcount
      End Get
      Set(value As Boolean)
        If _brefreshsensorcount <> value Then
          _brefreshsensorcount = value
          RaiseSettingChanged(SettingName.bRefreshSensorCount, value, False)
        End If
      End Set
    End Property
    Public Overridable Property b7Bits As Boolean
      <DebuggerNonUserCode()> Get
        Return _b7bits
      End Get
      Set(value As Boolean)
        If _b7bits <> value Then
          _b7bits = value
          RaiseSettingChanged(SettingName.b7Bits, value, False)
        End If
      End Set
    End Property
    Public Overridable Property DiscAdr As String
      <DebuggerNonUserCode()> Get
        Return _discadr
      End Get
      Set(value As String)
        If _discadr <> value Then
          _discadr = value
          RaiseSettingChanged(SettingName.DiscAdr, value, False)
        End If
      End Set
    End Property
    Public Overridable Property DiscBaud As Integer
      <DebuggerNonUserCode()> Get
        Return _discbaud
      End Get
      Set(value As Integer)
        If _discbaud <> value Then
          _discbaud = value
          RaiseSettingChanged(SettingName.DiscBaud, value, False)
        End If
      End Set
    End Property
    Public Overridable Property bMenuStripVisible As Boolean
      <DebuggerNonUserCode()> Get
        Return _bmenustripvisible
      End Get
      Set(value As Boolean)
        If _bmenustripvisible <> value Then
          _bmenustripvisible = value
          ' This is the only setting here reported as a menu-item setting.
          RaiseMenuItemSettingChanged(SettingName.ListMenuStripVisible, value)
        End If
      End Set
    End Property

    ''' <summary>
    ''' Starts a discovery on the collection the tool presents, with the discover settings given.
    ''' False when the tool presents no collection or the collection cannot discover now.
    ''' </summary>
    Public Shared Function DiscoverEx(tool As Object, settings As DevicePresentationSettings) As Boolean
      ' TypeOf on Nothing is False, so a Nothing tool also returns False here.
      If Not TypeOf tool Is Interfaces.IDevicePresentationTool OrElse settings Is Nothing Then Return False
      Dim presentation As DevicePresentation = DirectCast(tool, Interfaces.IDevicePresentationTool).Presentation
      If presentation Is Nothing Then Return False
      Dim devs As DeviceCollection = presentation.PresentedDeviceCollection
      If devs Is Nothing OrElse Not devs.CanDiscover Then Return False
      With settings
        ' The fourth argument is the constant True, not a setting. Because the call is
        ' asynchronous, True from this function means the discovery was started, not that it
        ' finished.
        devs.DiscoverAsync(.bKeepPortOpened, .bAutoSelectSourceObject, .bAutoSelectParameter, True, .DiscDevMax, .DiscPort, .DiscPortType, If(.bRefreshSensorCount, 1, 0), .b7Bits, .DiscAdr, .DiscBaud)
      End With
      Return True
    End Function
#End Region

#Region "Parent"
    Public Overridable Property ParentActivitateProperty As DevicePresentationParentActivateProperty
      <DebuggerNonUserCode()> Get
        Return _parentactivitateproperty
      End Get
      Set(value As DevicePresentationParentActivateProperty)
        ' Enum values are compared directly, so assigning the current value raises no event.
        If _parentactivitateproperty <> value Then
          _parentactivitateproperty = value
          RaiseSettingChanged(SettingName.ParentActiveProperty, value, False)
        End If
      End Set
    End Property
    ''' <summary>
    ''' Neither Name nor Parent checks for change or raises SettingChanged, yet both change
    ''' StreamingKey and therefore CanStream.
    ''' </summary>
    Public Overridable Property Name As String
      <DebuggerNonUserCode()> Get
        Return _name
      End Get
      Set(value As String)
        _name = value
      End Set
    End Property
    ''' <summary>
    ''' The control the settings belong to; its name keys the settings in the configuration file.
    ''' </summary>
    <Browsable(False)>
    Public Overridable Property Parent As Object
      <DebuggerNonUserCode()> Get
        Return _parent
      End Get
      Set(value As Object)
        _parent = value
      End Set
    End Property
#End Region

#Region "Streaming"
    ''' <summary>
    ''' Name, else the name of the parent control.
    ''' </summary>
    Public Overridable ReadOnly Property StreamingKey As String
      Get
        ' Name takes priority. With Name empty and a parent Control named "grid1", the key is
        ' "grid1". With a parent that is not a Control, the result is Nothing.
        If Not String.IsNullOrEmpty(Name) Then Return Name
        If TypeOf Parent Is Control Then Return DirectCast(Parent, Control).Name
        Return Nothing
      End Get
    End Property
    ''' <summary>
    ''' Settings without a key are not streamed.
    ''' </summary>
    Public Overridable ReadOnly Property CanStream As Boolean
      Get
        ' Any key other than Nothing or empty text makes the settings streamable.
        Return Not String.IsNullOrEmpty(StreamingKey)
      End Get
    End Property
    ''' <summary>
    ''' The base hooks do nothing. Derived settings override them to read and write their own
    ''' values, and __streamed is reset at the start of every load or save.
    ''' </summary>
    Public Overridable Sub LoadBeginFromStream(e As FileStreamLoadBeginEventArgs)
    End Sub
    Public Overridable Sub LoadFromStream(e As FileStreamLoadingEventArgs)
    End Sub
    Public Overridable Sub SaveToStream(e As FileStreamSaveEventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Takes over the discover and parent settings of another settings object.
    ''' </summary>
    Public Overridable Sub Copy(settings As DevicePresentationSettings)
      ' Every assignment goes through a setter, so each differing value raises its own
      ' SettingChanged in this order. Name and Parent are not copied, so a copy has no streaming
      ' key until one is set.
      bKeepPortOpened = settings.bKeepPortOpened
      bAutoSelectSourceObject = settings.bAutoSelectSourceObject
      bAutoSelectParameter = settings.bAutoSelectParameter
      DiscDevMax = settings.DiscDevMax
      DiscPort = settings.DiscPort
      DiscPortType = settings.DiscPortType
      bRefreshSensorCount = settings.bRefreshSensorCount
      b7Bits = settings.b7Bits
      DiscAdr = settings.DiscAdr
      DiscBaud = settings.DiscBaud
      bMenuStripVisible = settings.bMenuStripVisible
      ParentActivitateProperty = settings.ParentActivitateProperty
    End Sub
    ''' <summary>
    ''' A new settings object of the same type holding a copy of these settings.
    ''' </summary>
    Public Overridable Function CreateBackup() As DevicePresentationSettings
      ' An override of Copy in a derived class also runs here, so the backup includes the extra
      ' values of that class.
      Dim backup = DirectCast(Activator.CreateInstance(Me.GetType()), DevicePresentationSettings)
      backup.Copy(Me)
      Return backup
    End Function

    ''' <summary>
    ''' Each access creates a new wrapper around this object.
    ''' </summary>
    Public ReadOnly Property [To] As DevicePresentationSettingsCast
      Get
        Return New DevicePresentationSettingsCast(Me)
      End Get
    End Property

    ''' <summary>
    ''' Only the references to the parent and the presentation are dropped. Handlers attached to
    ''' SettingChanged stay attached.
    ''' </summary>
    Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
      _parent = Nothing
      __presentation = Nothing
    End Sub
  End Class

  ''' <summary>
  ''' Typed views of a settings object; a cast to the wrong type throws InvalidCastException.
  ''' </summary>
  Public Class DevicePresentationSettingsCast
    ''' <summary>
    ''' The wrapped object is kept as passed. If it is Nothing, each typed view returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Private _settings As DevicePresentationSettings
    Public Sub New(settings As DevicePresentationSettings)
      _settings = settings
    End Sub
    ''' <summary>
    ''' DirectCast only succeeds when the runtime type is DeviceParameterSettings or derives from
    ''' it.
    ''' </summary>
    Public ReadOnly Property ToDeviceParameterSettings As DeviceParameterSettings
      Get
        Return DirectCast(_settings, DeviceParameterSettings)
      End Get
    End Property
    Public ReadOnly Property ToDeviceParameterThresholdSettings As DeviceParameterThresholdSettings
      Get
        Return DirectCast(_settings, DeviceParameterThresholdSettings)
      End Get
    End Property
    Public ReadOnly Property ToDeviceParameterListSettings As DeviceParameterListSettings
      Get
        Return DirectCast(_settings, DeviceParameterListSettings)
      End Get
    End Property
  End Class

End Namespace
