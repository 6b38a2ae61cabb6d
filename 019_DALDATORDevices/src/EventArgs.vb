' Defines the argument classes that are handed to handlers of parameter, exception, driver file,
' reload, port, discovery, collection and configuration-file events. Most classes store the values
' given to their constructor and expose them read-only. Several wrap an argument object from a
' lower API layer (epyr, e, _e) and forward their properties to it, and a few settable properties
' write straight into that wrapped object's fields. Parameter lookups and progress figures are
' worked out again on every property read rather than stored. Many subclasses add only a
' constructor, so handlers can tell events apart by argument type while sharing the base members.
Imports DALDATOR.API.Discover

''' <summary>
''' Daten des Ereignisses "PresentingData": ein Parameter wurde dargestellt (gelesen).
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class PresentingDataEventArgs : Inherits ParameterNameEventArgs
  Private _pindex As Integer
  ''' <summary>
  ''' pindex defaults to -1 when the caller gives no index.
  ''' </summary>
  Public Sub New(py As Py, paramname As String, Optional pindex As Integer = -1)
    MyBase.New(py, paramname)
    _pindex = pindex
  End Sub
  Public ReadOnly Property ParameterIndex As Integer
    Get
      Return _pindex
    End Get
  End Property
  ''' <summary>
  ''' The lookup by short name runs again on each read, so it reflects the source's supported
  ''' parameters at the time of the read, not at the time the event was raised.
  ''' </summary>
  Public Overridable ReadOnly Property ParameterHeader As ParameterHeader
    Get
      If SourceObject Is Nothing Then Return Nothing
      ' Yields Nothing when the source has no parameter with this short name, which is what
      ' ParameterSupported tests.
      Return SourceObject.FindSupportedParameterByShortName(ParameterName)
    End Get
  End Property
  ''' <summary>
  ''' Reads ParameterHeader up to three times, so the short-name lookup may run three times per
  ''' call.
  ''' </summary>
  Public Overridable ReadOnly Property ParameterData As ParameterData
    Get
      ' A header that is not parameter data gives Nothing here rather than a failed cast.
      If ParameterHeader Is Nothing OrElse Not ParameterHeader.IsParameterData Then Return Nothing
      Return CType(ParameterHeader, ParameterData)
    End Get
  End Property
  Public Overridable ReadOnly Property ParameterSupported As Boolean
    Get
      Return ParameterHeader IsNot Nothing
    End Get
  End Property
End Class

''' <summary>
''' Daten des Ereignisses "ParameterValueChanged": Wert geschrieben, ParameterReadValue ist der
''' danach gelesene Wert.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class ParameterValueChangedEventArgs : Inherits ParameterNameEventArgs
  Private _newvalue As String
  Private _readvalue As String
  Private _writeerror As String
  Public Overrides Function ToString() As String
    ' The read-back value comes first and the requested value follows in brackets: parameter "T",
    ' written "21", read back "20" gives "T=20 (21)".
    Return String.Format("{0}={1} ({2})", ParameterName, _readvalue, _newvalue)
  End Function
  ''' <summary>
  ''' newvalue is what was written and readvalue is what was read afterwards; the two differ when
  ''' the source changed or refused the value.
  ''' </summary>
  Public Sub New(py As Py, paramname As String, newvalue As String, readvalue As String)
    MyBase.New(py, paramname)
    _newvalue = newvalue
    _readvalue = readvalue
    ' The write error of the source is taken now, the write that raised this event set it.
    If py IsNot Nothing Then _writeerror = py.WriteParameterLastErrorMessage
  End Sub
  Public ReadOnly Property ParameterNewValue As String
    Get
      Return _newvalue
    End Get
  End Property
  Public ReadOnly Property ParameterReadValue As String
    Get
      Return _readvalue
    End Get
  End Property
  ''' <summary>
  ''' The error text of a refused write, "" when the write went through.
  ''' </summary>
  Public ReadOnly Property WriteParameterErrorMessage As String
    Get
      Return _writeerror
    End Get
  End Property
  ''' <summary>
  ''' A Nothing message, for example when py was Nothing in the constructor, counts as not failed,
  ''' the same as "".
  ''' </summary>
  Public ReadOnly Property WriteParameterFailed As Boolean
    Get
      Return Not String.IsNullOrEmpty(_writeerror)
    End Get
  End Property
  ''' <summary>
  ''' Unlike PresentingDataEventArgs, this class has no ParameterData or ParameterSupported helpers;
  ''' a Nothing result means the name is not supported by the source.
  ''' </summary>
  Public Overridable ReadOnly Property ParameterHeader As ParameterHeader
    Get
      If SourceObject Is Nothing Then Return Nothing
      Return SourceObject.FindSupportedParameterByShortName(ParameterName)
    End Get
  End Property
End Class

''' <summary>
''' Daten der Ereignisse "SelectedParameterNumberChanging" (mit Cancel) und
''' "SelectedParameterNumberChanged".
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class SelectedParameterNumberChangingEventArgs : Inherits CancelSourceObjectEventArgs
  Private _padt As ParameterData
  ''' <summary>
  ''' padt must not be Nothing, because its SourceObject is read in the base call before anything
  ''' else runs.
  ''' </summary>
  Public Sub New(padt As ParameterData, cancel As Boolean)
    ' cancel is the starting value of the Cancel flag that handlers may change.
    MyBase.New(padt.SourceObject, cancel)
    _padt = padt
  End Sub
  Public ReadOnly Property ParameterData As ParameterData
    Get
      Return _padt
    End Get
  End Property
End Class
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class SelectedParameterNumberChangedEventArgs : Inherits SourceObjectEventArgs
  Private _padt As ParameterData
  ''' <summary>
  ''' padt must not be Nothing, because its SourceObject is passed to the base constructor.
  ''' </summary>
  Public Sub New(padt As ParameterData)
    MyBase.New(padt.SourceObject)
    _padt = padt
  End Sub
  Public ReadOnly Property ParameterData As ParameterData
    Get
      Return _padt
    End Get
  End Property
End Class

''' <summary>
''' Daten der Ereignisse "Exception" und "UnhandledException". Handled setzen, wenn der Fehler
''' behandelt ist; sonst zeigt TryShowMsgBox kritische Fehler an.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class ExceptionEventArgs : Inherits RaiseEventNameEventArgs
  Private _ex As Exception
  Public Overrides Function ToString() As String
    ' Formatting through String.Format gives "" when the exception is Nothing instead of throwing.
    Return String.Format("{0}", _ex)
  End Function
  Public Sub New(ex As Exception)
    MyBase.New()
    _ex = ex
  End Sub
  Public ReadOnly Property Exception As Exception
    Get
      Return _ex
    End Get
  End Property
  ''' <summary>
  ''' Starts False, so an exception counts as unhandled until a handler sets this.
  ''' </summary>
  Public Property Handled As Boolean
  ''' <summary>
  ''' Starts True, so a handler has to clear it to mark the error as non-critical.
  ''' </summary>
  Public Property Critical As Boolean = True
End Class

''' <summary>
''' Daten des Ereignisses "PyrSaveLoad": Sichern, Laden, Löschen oder Drucken von .pyr/.sen.
''' epyr sind die Daten des Treibers; Cancel und HresultHandled gehen an ihn zurück.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class PyrSaveLoadEventArgs : Inherits RaiseEventNameEventArgs
  Private _source As Object
  ''' <summary>
  ''' The public field makes the wrapped arguments reachable to handlers, and all progress and flag
  ''' properties below read from it.
  ''' </summary>
  Public epyr As API.Pyr.Pyr.PyrSaveLoadEventArgs
  Public Overrides Function ToString() As String
    ' Shows the progress line, which is "" while no operation is running.
    Return ProgressMessage
  End Function
  Public Sub New(source As Object, e As API.Pyr.Pyr.PyrSaveLoadEventArgs)
    MyBase.New()
    _source = source
    epyr = e
  End Sub
  ''' <summary>
  ''' The Py or DeviceCollection the event came from.
  ''' </summary>
  Public ReadOnly Property SourceObject As Object
    Get
      Return _source
    End Get
  End Property
  ''' <summary>
  ''' The device or sensor the file is for.
  ''' </summary>
  Public ReadOnly Property Name As String
    Get
      ' Only a DeviceCollection source with a positive device number is resolved to its pyrometer;
      ' device number 0 or below, or any other source, falls back to the source's own text.
      If TypeOf _source Is DeviceCollection AndAlso epyr.devno > 0 Then Return CType(_source, DeviceCollection).Pyrometer(CUInt(epyr.devno), CUInt(epyr.senno)).ToString
      ' Gives "" when the source is Nothing.
      Return String.Format("{0}", _source)
    End Get
  End Property
  Public Property Cancel As Boolean
    Get
      Return epyr.bcancel
    End Get
    Set(value As Boolean)
      ' Writes into the wrapped epyr rather than keeping a copy in this object.
      epyr.bcancel = value
    End Set
  End Property
  Public Property HresultHandled As Boolean
    Get
      Return epyr.hresulthandled
    End Get
    Set(value As Boolean)
      epyr.hresulthandled = value
    End Set
  End Property
  Public ReadOnly Property ProgressRunning As Boolean
    Get
      Return epyr.brunning
    End Get
  End Property
  ''' <summary>
  ''' The fixed 0 to 100 range matches the clamping done in ProgressValue.
  ''' </summary>
  Public ReadOnly Property ProgressMinimum As Integer
    Get
      Return 0
    End Get
  End Property
  Public ReadOnly Property ProgressMaximum As Integer
    Get
      Return 100
    End Get
  End Property
  ''' <summary>
  ''' Percent of the parameters done: the number of the streamed parameter of all parameters.
  ''' </summary>
  Public ReadOnly Property ProgressValue As Integer
    Get
      ' The total parameter count is queried again on each read.
      Dim cnt As Integer = CInt(API.Parameter.Parameter.ReadParamCount())
      ' A count of zero or less would make the division meaningless, so progress is reported as 0.
      If cnt <= 0 Then Return 0
      ' The division gives a Double that CInt rounds before clamping: parameter 37 of 120 gives
      ' 30.83, shown as 31; parameter 130 of 120 gives 108.3, clamped to 100.
      Return Math.Max(0, Math.Min(100, CInt(epyr.eprogressed.paramnumber * 100 / cnt)))
    End Get
  End Property
  Public ReadOnly Property ProgressMessage As String
    Get
      ' Flags are checked in the order load, save, delete, print, so the first flag that is set
      ' names the task; with none set the task is "".
      Dim task As String = If(epyr.bload, "LOADING", If(epyr.bsave, "SAVING", If(epyr.bdelete, "DELETING", If(epyr.bprint, "PRINTING", ""))))
      ' Returns "" whenever the operation is not running, whatever the task flags say.
      If Not epyr.brunning Then Return ""
      ' For example, saving at parameter 37 of 120 gives "SAVING 31%".
      Return String.Format("{0} {1}%", task, ProgressValue)
    End Get
  End Property
End Class

''' <summary>
''' Daten des Ereignisses "ReloadRequired": ein geschriebener Parameter verlangt das Neulesen eines
''' anderen oder eine neue Suche.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class ReloadRequiredEventArgs : Inherits RaiseEventNameEventArgs
  Private _source As Object
  ''' <summary>
  ''' The public field shares its name with the constructor parameter, which is why the constructor
  ''' assigns it through Me.e.
  ''' </summary>
  Public e As API.Cfg.Cfg.ReloadRequiredEventArgs
  Public Overrides Function ToString() As String
    Return e.ToString
  End Function
  Public Sub New(source As Object, e As API.Cfg.Cfg.ReloadRequiredEventArgs)
    MyBase.New()
    _source = source
    Me.e = e
  End Sub
  Public ReadOnly Property SourceObject As Object
    Get
      Return _source
    End Get
  End Property
  ''' <summary>
  ''' Tells handlers that a new discovery is needed; DiscoverHandled is how they report that they
  ''' dealt with it.
  ''' </summary>
  Public ReadOnly Property DiscoverRequired As Boolean
    Get
      Return e.discoverrequired
    End Get
  End Property
  Public Property DiscoverHandled As Boolean
    Get
      Return e.discoverhandled
    End Get
    Set(value As Boolean)
      ' Writes the handler's answer into the wrapped e.
      e.discoverhandled = value
    End Set
  End Property
End Class

''' <summary>
''' Daten der Ereignisse "PortBlocked" und "PortReleased".
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class PortDataEventArgs : Inherits RaiseEventNameEventArgs
  Private _portdata As Settings
  Public Sub New(portdata As Settings)
    MyBase.New()
    _portdata = portdata
  End Sub
  Public ReadOnly Property PortData As Settings
    Get
      Return _portdata
    End Get
  End Property
End Class

''' <summary>
''' Daten der Ereignisse "DiscoverBegin", "DiscoverFound" und "DiscoverCompleted" der
''' DeviceCollection; sie lesen die Daten der Suche im Treiber.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class DiscoverBeginEventArgs : Inherits RaiseEventNameEventArgs
  ''' <summary>
  ''' All properties and ToString forward to this object, so it must not be Nothing.
  ''' </summary>
  Private _e As DiscoverModule.DiscoverBeginEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  Public Sub New(e As DiscoverModule.DiscoverBeginEventArgs)
    MyBase.New()
    _e = e
  End Sub
  ''' <summary>
  ''' The six Ui properties give the lower and upper bounds of the address, baud rate and port
  ''' ranges covered by the discovery.
  ''' </summary>
  Public ReadOnly Property DiscoverAddressUiMin As Integer
    Get
      Return _e.DiscoverAddressUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverAddressUiMax As Integer
    Get
      Return _e.DiscoverAddressUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverBaudRateUiMin As Integer
    Get
      Return _e.DiscoverBaudRateUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverBaudRateUiMax As Integer
    Get
      Return _e.DiscoverBaudRateUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverPortUiMin As Integer
    Get
      Return _e.DiscoverPortUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverPortUiMax As Integer
    Get
      Return _e.DiscoverPortUiMax
    End Get
  End Property
End Class
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class DiscoverCompletedEventArgs : Inherits RaiseEventNameEventArgs
  Private _e As DiscoverModule.DiscoverCompletedEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  Public Sub New(e As DiscoverModule.DiscoverCompletedEventArgs)
    MyBase.New()
    _e = e
  End Sub
  Public ReadOnly Property TotalFoundDeviceCount As Integer
    Get
      Return _e.TotalFoundDeviceCount
    End Get
  End Property
End Class
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class DiscoverFoundEventArgs : Inherits DeviceEventArgs
  Private _e As DiscoverModule.DiscoverFoundEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  ''' <summary>
  ''' dev goes to the DeviceEventArgs base, while the discovery data stays reachable through e.
  ''' </summary>
  Public Sub New(dev As Device, e As DiscoverModule.DiscoverFoundEventArgs)
    MyBase.New(dev)
    _e = e
  End Sub
  Public ReadOnly Property e As DiscoverModule.DiscoverFoundEventArgs
    Get
      Return _e
    End Get
  End Property
End Class

''' <summary>
''' Basisklasse der Ereignisse einer DeviceCollection (Auswahl geändert, erzeugt).
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class DeviceCollectionEventArgs : Inherits RaiseEventNameEventArgs
  Private _devs As DeviceCollection
  Public Overrides Function ToString() As String
    ' Gives "" when no collection was passed.
    Return String.Format("{0}", _devs)
  End Function
  Public Sub New(devs As DeviceCollection)
    MyBase.New()
    _devs = devs
  End Sub
  Public ReadOnly Property DeviceCollection As DeviceCollection
    Get
      Return _devs
    End Get
  End Property
End Class
''' <summary>
''' Adds nothing to its base; the separate type tells handlers which selection changed.
''' </summary>
<Serializable()> Public Class SelectedSourceObjectChangedEventArgs : Inherits DeviceCollectionEventArgs
  Public Sub New(devs As DeviceCollection)
    MyBase.New(devs)
  End Sub
End Class
<Serializable()> Public Class SelectedDeviceNumberChangedEventArgs : Inherits DeviceCollectionEventArgs
  Public Sub New(devs As DeviceCollection)
    MyBase.New(devs)
  End Sub
End Class
<Serializable()> Public Class SelectedSensorNumberChangedEventArgs : Inherits DeviceCollectionEventArgs
  Public Sub New(devs As DeviceCollection)
    MyBase.New(devs)
  End Sub
End Class
<Serializable()> Public Class SelectedParameterChangedEventArgs : Inherits DeviceCollectionEventArgs
  Public Sub New(devs As DeviceCollection)
    MyBase.New(devs)
  End Sub
End Class
''' <summary>
''' Raised by DeviceCollection.RaiseDeviceCollectionCreated, which passes the same collection as
''' sender and here.
''' </summary>
<Serializable()> Public Class DeviceCollectionCreatedEventArgs : Inherits DeviceCollectionEventArgs
  Public Sub New(devs As DeviceCollection)
    MyBase.New(devs)
  End Sub
End Class
<Serializable()> Public Class DeviceCreatedEventArgs : Inherits DeviceEventArgs
  Public Sub New(dev As Device)
    MyBase.New(dev)
  End Sub
End Class

''' <summary>
''' Daten der Datei-Ereignisse der DeviceCollection (Konfigurationsdatei .cfg).
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode>
Public Class FileEventArgs : Inherits RaiseEventNameEventArgs
  ''' <summary>
  ''' Holds the full path of the configuration file as passed in; ToString and FullFileName both
  ''' return it unchanged.
  ''' </summary>
  Private _file As String
  Public Overrides Function ToString() As String
    Return _file
  End Function
  Public Sub New(file As String)
    MyBase.New()
    _file = file
  End Sub
  Public ReadOnly Property FullFileName As String
    Get
      Return _file
    End Get
  End Property
End Class
<Serializable()> Public Class FileLoadBeginEventArgs : Inherits FileEventArgs
  Public Sub New(file As String)
    MyBase.New(file)
  End Sub
End Class
<Serializable()> Public Class FileLoadCompletedEventArgs : Inherits FileEventArgs
  Public Sub New(file As String)
    MyBase.New(file)
  End Sub
End Class
<Serializable()> Public Class FileSaveBeforeLoadingRequiredEventArgs : Inherits FileEventArgs
  Private _loadingemptyfile As Boolean
  ''' <summary>
  ''' loadingemptyfile arrives as text and is converted with CBool: "True" or "False" in any letter
  ''' case, or a number where zero means False; any other text throws InvalidCastException.
  ''' </summary>
  Public Sub New(file As String, loadingemptyfile As String)
    MyBase.New(file)
    _loadingemptyfile = CBool(loadingemptyfile)
  End Sub
  Public ReadOnly Property LoadingEmptyFile As Boolean
    Get
      Return _loadingemptyfile
    End Get
  End Property
End Class
<Serializable()> Public Class FileSaveEventArgs : Inherits FileEventArgs
  Private _reason As FileSaveReason
  ''' <summary>
  ''' reason tells handlers why the save happens and is shared by FileSaveBeginEventArgs and
  ''' FileSaveCompletedEventArgs.
  ''' </summary>
  Public Sub New(file As String, reason As FileSaveReason)
    MyBase.New(file)
    _reason = reason
  End Sub
  Public ReadOnly Property Reason As FileSaveReason
    Get
      Return _reason
    End Get
  End Property
End Class
<Serializable()> Public Class FileSaveBeginEventArgs : Inherits FileSaveEventArgs
  Public Sub New(file As String, reason As FileSaveReason)
    MyBase.New(file, reason)
  End Sub
End Class
<Serializable()> Public Class FileSaveCompletedEventArgs : Inherits FileSaveEventArgs
  Public Sub New(file As String, reason As FileSaveReason)
    MyBase.New(file, reason)
  End Sub
End Class
