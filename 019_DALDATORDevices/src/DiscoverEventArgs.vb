Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Daten des Ereignisses "DeviceDriver.DiscoverProgressed".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DiscoverProgressedEventArgs : Inherits Devices.ProgressedEventArgs

  ''' <summary>
  ''' Every property below forwards to this wrapped object; setters write into _e and keep no
  ''' value of their own here.
  ''' </summary>
  Private _e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverProgressedEventArgs
  Public Overrides Function ToString() As String
    ' DebuggerDisplay calls ToString, so the debugger shows the text of the wrapped object.
    Return _e.ToString
  End Function
  Public Sub New(e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverProgressedEventArgs)
    ' e must not be Nothing, because it is read here for the base progress value before it is
    ' stored.
    MyBase.New(Nothing, e.DiscoverProgressUiVal, False)
    _e = e
  End Sub

  ''' <summary>
  ''' Den Suchvorgang unterbrechen.
  ''' Das Ereignis "Discover.Cancelled" wird ausgelöst. nach dem abbruch
  ''' </summary>
  ''' <value>True, um Suchvorgang zu unterbrechen.</value>
  ''' <returns>ture wenn die Suche unterbrochen werden soll.</returns>
  Public Overridable Property CancelDiscover As Boolean
    Get
      ' Reads the wrapped flag at each call, so a value set by another handler of the same event
      ' is seen here.
      Return _e.CancelDiscover
    End Get
    Set(value As Boolean)
      ' The choice is stored only in _e; this class does not act on it.
      _e.CancelDiscover = value
    End Set
  End Property
  Public Overridable Property CancelSingle() As Boolean
    Get
      Return _e.CancelSingle
    End Get
    Set(ByVal value As Boolean)
      _e.CancelSingle = value
    End Set
  End Property

  ''' <summary>
  ''' Deviceadresse mit Device gefunden.
  ''' </summary>
  ''' <value>true=device gefunden, sonst false.</value>
  ''' <returns>true per device angeschlossen und gefunden</returns>
  Public ReadOnly Property DeviceFound() As Boolean
    Get
      Return _e.DeviceFound
    End Get
  End Property


  ''' <summary>
  ''' Passed through unchanged. No check against DeviceFound is made here, unlike
  ''' DeviceFoundEventArgs.Settings.
  ''' </summary>
  Public ReadOnly Property DeviceSettings() As API.Discover.DiscoverModule.devset
    Get
      Return _e.DeviceSettings
    End Get
  End Property
  ''' <summary>
  ''' Deviceadresse mit Device gefunden.
  ''' </summary>
  ''' <value>Deviceadresse als text "01".</value>
  ''' <returns>Addresse mit Device gefunden.</returns>
  Public ReadOnly Property DiscoverAddress() As String
    Get
      Return _e.DiscoverAddress
    End Get
  End Property
  ''' <summary>
  ''' The UiMin, UiMax and UiVal values are passed through as they come. Nothing here clamps UiVal
  ''' into the UiMin..UiMax range.
  ''' </summary>
  Public ReadOnly Property DiscoverAddressUiMax() As Integer
    Get
      Return _e.DiscoverAddressUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverAddressUiMin() As Integer
    Get
      Return _e.DiscoverAddressUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverAddressUiVal() As Integer
    Get
      Return _e.DiscoverAddressUiVal
    End Get
  End Property
  ''' <summary>
  ''' Baudrate für die momentane Suche.
  ''' </summary>
  ''' <value>103400</value>
  ''' <returns>Momentan untersuchste Baudrate.</returns>
  Public ReadOnly Property DiscoverBaudRate() As Integer
    Get
      Return _e.DiscoverBaudRate
    End Get
  End Property
  ''' <summary>
  ''' Baud counterpart of the address range. It is passed through unchanged, like the others.
  ''' </summary>
  Public ReadOnly Property DiscoverBaudUiMax() As Integer
    Get
      Return _e.DiscoverBaudUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverBaudUiMin() As Integer
    Get
      Return _e.DiscoverBaudUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverBaudUiVal() As Integer
    Get
      Return _e.DiscoverBaudUiVal
    End Get
  End Property
  ''' <summary>
  ''' Alle Geräte wurden durchsucht.
  ''' </summary>
  ''' <value>true, alle devices und baudrates wurden durchsucht sonst false.</value>
  ''' <returns>true, alle Discover beendet sonst false.</returns>
  Public ReadOnly Property DiscoverEnd() As Boolean
    Get
      ' Read at each call from the wrapped object, not captured at construction.
      Return _e.DiscoverEnd
    End Get
  End Property
  ''' <summary>
  ''' Schnittstelle für die momentane Suche.
  ''' </summary>
  ''' <value>"COM1" oder "USB0". </value>
  ''' <returns>Momentan untersuchste Schnittstelle.</returns>
  Public ReadOnly Property DiscoverPort() As String
    Get
      Return _e.DiscoverPort
    End Get
  End Property
  ''' <summary>
  ''' Port counterpart of the address and baud ranges. It is also not clamped.
  ''' </summary>
  Public ReadOnly Property DiscoverPortUiMax() As Integer
    Get
      Return _e.DiscoverPortUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverPortUiMin() As Integer
    Get
      Return _e.DiscoverPortUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverPortUiVal() As Integer
    Get
      Return _e.DiscoverPortUiVal
    End Get
  End Property
  ''' <summary>
  ''' Fortschritt der Gesamtsuche von 'DiscoverProgressUiMin' bis 'DiscoverProgressUiMax'.
  ''' </summary>
  Public ReadOnly Property DiscoverProgressUiMax() As Integer
    Get
      ' This maximum and the minimum below come from the wrapped object. The base class only
      ' gets the value passed in the constructor.
      Return _e.DiscoverProgressUiMax
    End Get
  End Property
  Public ReadOnly Property DiscoverProgressUiMin() As Integer
    Get
      Return _e.DiscoverProgressUiMin
    End Get
  End Property
  Public ReadOnly Property DiscoverProgressUiVal() As Integer
    Get
      Return _e.DiscoverProgressUiVal
    End Get
  End Property
  ''' <summary>
  ''' Timeout der momentanen Suche.
  ''' </summary>
  ''' <value> 1000 = 1000 Millisekunden oder 1 Sekunde.</value>
  Public ReadOnly Property DiscoverTimeOut() As Integer
    Get
      Return _e.DiscoverTimeOut
    End Get
  End Property

  Public ReadOnly Property ErrorMessage() As String
    Get
      Return _e.ErrorMessage
    End Get
  End Property

  Public ReadOnly Property IsSingleDeviceFound() As Boolean
    Get
      Return _e.IsSingleDeviceFound
    End Get
  End Property

  ''' <summary>
  ''' Wenn True wird der Suchschritt wiederholt.
  ''' Wiederholung beenden und nächsten Suchschritt starten, muß der Wert false sein.
  ''' </summary>
  ''' <value>True um Suchschritt zu wiederhohlen</value>
  ''' <returns>true wenn den Suchschritt wiederhohlt werden soll sonst false.</returns>
  Public Overridable Property RepeatThisDiscoverStep() As Boolean
    Get
      ' This class never resets the flag. It stays as the last handler left it in the wrapped
      ' object.
      Return _e.RepeatThisDiscoverStep
    End Get
    Set(ByVal value As Boolean)
      _e.RepeatThisDiscoverStep = value
    End Set
  End Property

  ''' <summary>
  ''' Deviceadresse mit Sensor gefunden.
  ''' </summary>
  ''' <value>true=device mit sensor gefunden, sonst false.</value>
  ''' <returns>true = Sensor an Device gefunden</returns>
  Public ReadOnly Property SensorFound() As Boolean
    Get
      Return _e.SensorFound
    End Get
  End Property
  ''' <summary>
  ''' Passed through unchanged, also when SensorFound is false.
  ''' </summary>
  Public ReadOnly Property SensorSettings() As Global.DALDATOR.API.Discover.DiscoverModule.senset
    Get
      Return _e.SensorSettings
    End Get
  End Property

  ''' <summary>
  ''' Zähldevice incl. mehrfache vorhandene.
  ''' </summary>
  Public ReadOnly Property TotalFoundDeviceCount() As Integer
    Get
      ' Counts include repeated finds, so the value can exceed the number of distinct devices.
      Return _e.TotalFoundDeviceCount
    End Get
  End Property
  ''' <summary>
  ''' Summe der Sensoren incl. mehrfach vorhandene.
  ''' </summary>
  ''' <returns>0..n</returns>
  Public ReadOnly Property TotalFoundSensorCount() As Integer
    Get
      Return _e.TotalFoundSensorCount
    End Get
  End Property

End Class
''' <summary>
''' Ereignis DeviceDriver.DeviceFound; wird ausgelöst, wenn das device gefunden wurde.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceFoundEventArgs : Inherits DeviceEventArgs

  ''' <summary>
  ''' The same kind of found args is wrapped here and in SensorFoundEventArgs.
  ''' </summary>
  Private _e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  '''  <param name="dev">Instance.</param>
  '''  <param name="e">Instance.</param>
  Public Sub New(ByVal dev As Device, e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs)
    ' dev becomes the base source object, so the Device property of DeviceEventArgs casts it
    ' back.
    MyBase.New(dev)
    _e = e
  End Sub

  ''' <summary>
  ''' Deviceeinstellung für das gefunden Device.
  ''' </summary>
  ''' <returns>Settings des momentan gefunden Device</returns>
  Public ReadOnly Property Settings() As Global.DALDATOR.API.Discover.DiscoverModule.devset
    Get
      ' Both branches return DeviceSettings. The result is Nothing only when neither SensorFound
      ' nor DeviceFound is true.
      Dim devset As Global.DALDATOR.API.Discover.DiscoverModule.devset = Nothing
      If _e.SensorFound = True Then
        devset = _e.DeviceSettings
      ElseIf _e.DeviceFound Then
        devset = _e.DeviceSettings
      End If
      Return devset
    End Get
  End Property

  ''' <summary>
  ''' Wenn true, wird das "devicefound" ignoriert.
  ''' </summary>
  ''' <value>true um Ereignis zu ignorieren.</value>
  ''' <returns>true, wenn soll die Suche das Device oder ein Sensor ignorieren</returns>
  Public Overridable Property IgnoreFound() As Boolean
    Get
      ' The same IgnoreFoundDeviceSensor flag also backs SensorFoundEventArgs.IgnoreFound.
      Return _e.IgnoreFoundDeviceSensor
    End Get
    Set(ByVal value As Boolean)
      _e.IgnoreFoundDeviceSensor = value
    End Set
  End Property

  ''' <summary>
  ''' Friend, so only code in this assembly can reach the wrapped object.
  ''' </summary>
  Friend ReadOnly Property e() As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs
    Get
      Return _e
    End Get
  End Property

End Class
''' <summary>
''' Event DeviceDriver.SensorFound; wird ausgelöst, wenn ein Sensor mit dem device gefunden wurde.
''' ACHTUNG, auf dem Verbindungskabel können weitere Sensoren vorhanden sein.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorFoundEventArgs : Inherits SourceObjectEventArgs

  Private _e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs
  ''' <summary>
  ''' The sensor is kept here and also in the base _py. Sensor returns this copy of the reference.
  ''' </summary>
  Private _sen As Sensor
  Public Overrides Function ToString() As String
    Return _e.ToString
  End Function
  Public Sub New(sen As Sensor, e As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs)
    MyBase.New(sen)
    _e = e
    _sen = sen
  End Sub

  Public ReadOnly Property Sensor As Sensor
    Get
      Return _sen
    End Get
  End Property

  ''' <summary>
  ''' Sensorsetting für den gefunden Sensor.
  ''' Settings sind nur am Ereignis gültig.
  ''' </summary>
  Public ReadOnly Property Settings() As Global.DALDATOR.API.Discover.DiscoverModule.senset
    Get
      ' Both branches return SensorSettings. The result is Nothing when neither found flag is
      ' set.
      Dim senset As Global.DALDATOR.API.Discover.DiscoverModule.senset = Nothing
      If _e.SensorFound = True Then
        senset = _e.SensorSettings
      ElseIf _e.DeviceFound Then
        senset = _e.SensorSettings
      End If
      Return senset
    End Get
  End Property

  ''' <summary>
  ''' Wenn true, wird das "sensorfound" ignoriert.
  ''' </summary>
  Public Overridable Property IgnoreFound() As Boolean
    Get
      Return _e.IgnoreFoundDeviceSensor
    End Get
    Set(value As Boolean)
      _e.IgnoreFoundDeviceSensor = value
    End Set
  End Property
  ''' <summary>
  ''' Public here, whereas DeviceFoundEventArgs exposes the same kind of object only as Friend.
  ''' </summary>
  Public ReadOnly Property e() As Global.DALDATOR.API.Discover.DiscoverModule.DiscoverFoundEventArgs
    Get
      Return _e
    End Get
  End Property



End Class
