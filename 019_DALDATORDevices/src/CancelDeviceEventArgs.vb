Imports System.Security.Permissions

''' <summary>
''' Basisklasse der Events oder Methoden, die mit cancel arbeiten, z.B. Ein device
''' wird hinzugefügt, usw.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class PyAddedEventArgs : Inherits CancelSourceObjectEventArgs

  ''' <summary>
  ''' _py must not be Nothing, or ToString throws NullReferenceException.
  ''' </summary>
  Public Overrides Function ToString() As String
    If Cancel Then Return String.Format("Removing {0} ...", _py.ToString)
    Return String.Format("{0}", _py.ToString)
  End Function
  ''' <summary>
  ''' Friend constructor, so only types in this assembly can derive from this class.
  ''' </summary>
  Friend Sub New(py As Py, bcancel As Boolean)
    MyBase.New(py, bcancel)
  End Sub


  Public Overridable ReadOnly Property Settings() As Settings
    Get
      ' Read from the source object at each call, not captured when the event is created.
      Return _py.Settings
    End Get
  End Property
  Public Overridable ReadOnly Property Found() As Boolean
    Get
      Return _py.Found
    End Get
  End Property
  ''' <summary>
  ''' Bricht das Hinzufügen ab.
  ''' </summary>
  ''' <value>True um das Hinzufügen abzubrechen.</value>
  Public Overridable Overloads Property Cancel() As Boolean
    Get
      ' Every override level forwards to the base field, so there is only one cancel flag.
      Return MyBase.Cancel
    End Get
    Set(ByVal value As Boolean)
      MyBase.Cancel = value
    End Set
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "Sensors.SensorAdding".
''' <seeSensors></seeSensors>
''' </summary>
<System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorAddedEventArgs : Inherits PyAddedEventArgs

  Public Sub New(ByVal sensor As Sensor, ByVal bcancel As Boolean)
    MyBase.New(sensor, bcancel)
  End Sub

  ''' <summary>
  ''' Instanz des Sensors, welcher hinzugefügt wird.
  ''' </summary>
  Public Overridable Shadows ReadOnly Property Sensor() As Sensor
    Get
      ' The constructor only takes a Sensor, so this cast holds for instances built here.
      Return CType(_py, Sensor)
    End Get
  End Property

  ''' <summary>
  ''' Bricht das Hinzufügen des Sensors ab.
  ''' </summary>
  ''' <value>True um das Hinzufügen des Sensor abzubrechen.</value>
  Public Overrides Property Cancel() As Boolean
    Get
      Return MyBase.Cancel
    End Get
    Set(ByVal value As Boolean)
      MyBase.Cancel = value
    End Set
  End Property
  Public ReadOnly Property Device() As Device
    Get
      ' Reads the sensor's current device at call time.
      Return Me.Sensor.Device
    End Get
  End Property
  Public Overridable ReadOnly Property Sensors() As SensorCollection
    Get
      ' Returns Nothing for a sensor without a device instead of throwing.
      If Me.Device Is Nothing Then Return Nothing
      Return Me.Device.Sensors
    End Get
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.DeviceAdding".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceAddedEventArgs : Inherits PyAddedEventArgs
  Public Sub New(ByVal device As Device, ByVal bcancel As Boolean)
    MyBase.New(device, bcancel)
  End Sub

  ''' <summary>
  ''' Instanz des Device. Auf den Instanzdaten kann nun weitergearbeit werden.
  ''' </summary>
  Public Overridable Shadows ReadOnly Property Device() As Device
    Get
      ' The constructor only takes a Device, so this cast holds for instances built here.
      Return CType(_py, Device)
    End Get
  End Property
  ''' <summary>
  ''' Hier mit den Expressions Cancel = True/False kann der Device hinzufügen verhindert oder
  ''' ausgeführt werden.
  ''' </summary>
  Public Overrides Property Cancel() As Boolean
    Get
      Return MyBase.Cancel
    End Get
    Set(ByVal value As Boolean)
      MyBase.Cancel = value
    End Set
  End Property
  ''' <summary>
  ''' Die Devices.
  ''' </summary>
  Public ReadOnly Property Devices() As DeviceCollection
    Get
      ' This has no Nothing guard, so Device must be set before Devices is read.
      Return Me.Device.DeviceCollection
    End Get
  End Property

End Class

''' <summary>
''' Basisklasse der Ereignisse "Sensors.SensorRemoved" und "DeviceDriver.DeviceRemoved".
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class PyRemovedEventArgs : Inherits RaiseEventNameEventArgs

  ''' <summary>
  ''' This is a separate field from SourceObjectEventArgs._py. This branch derives from
  ''' RaiseEventNameEventArgs, so it has no SourceObject and no Cancel.
  ''' </summary>
  Protected _py As Py
  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  ''' <summary>
  ''' Friend constructor; only this assembly can derive from this class.
  ''' </summary>
  Friend Sub New(py As Py)
    MyBase.New()
    _py = py
  End Sub

End Class
''' <summary>
''' Ereignisdaten des Ereignisses "Sensors.SensorRemoved.".
''' <seeSensors></seeSensors>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorRemovedEventArgs : Inherits PyRemovedEventArgs

  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function

  Public Sub New(ByVal sen As Sensor)
    MyBase.New(sen)
  End Sub

  ''' <summary>
  ''' instanz ded Sensors, welcher entfernt wurde.
  ''' </summary>
  Public Overridable Overloads ReadOnly Property Sensor() As Sensor
    Get
      Return CType(_py, Sensor)
    End Get
  End Property
  Public ReadOnly Property OwnerDevice() As Device
    Get
      ' Read live from the sensor, so it reflects the sensor's device at the time of the call,
      ' not at removal.
      Return Me.Sensor.Device
    End Get
  End Property
End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.DeviceRemoved".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceRemovedEventArgs : Inherits PyRemovedEventArgs

  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(ByVal dev As Device)
    MyBase.New(dev)
  End Sub

  ''' <summary>
  ''' Instanz des device, welches entfernt wird.
  ''' </summary>
  Public Overridable Shadows ReadOnly Property Device() As Device
    Get
      ' Only a Device is ever passed to the base here, so the cast holds.
      Return CType(_py, Device)
    End Get
  End Property
End Class
