Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Basisklasse der Events  der Device.Devices.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class RaiseEventNameEventArgs : Inherits EventArgs
  ''' <summary>
  ''' Protected, and the class is MustInherit, so only derived event types create instances.
  ''' </summary>
  Protected Sub New()
    MyBase.New()
  End Sub

End Class

''' <summary>
''' Basisklasse des Ereignisses.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SourceObjectEventArgs : Inherits RaiseEventNameEventArgs
  ''' <summary>
  ''' Friend field. Code in this assembly reads it directly and bypasses an overridden
  ''' SourceObject.
  ''' </summary>
  Friend _py As Py
  Public Overrides Function ToString() As String
    ' Throws NullReferenceException when the source is Nothing. Subclasses that override this
    ' function still have the same requirement.
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(py As Py)
    MyBase.New()
    _py = py
  End Sub

  ''' <summary>
  '''   Retrun instance.
  ''' </summary>
  Public Overridable ReadOnly Property SourceObject() As Py
    Get
      ' This may be Nothing, because the constructor does not check py.
      Return _py
    End Get
  End Property
End Class
''' <summary>
''' Basisklasse der Events, die mit cancel arbeiten, z.B. Adding, Added, Removeing, Removed.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class CancelSourceObjectEventArgs : Inherits SourceObjectEventArgs

  Private _cancel As Boolean
  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(py As Py, bcancel As Boolean)
    MyBase.New(py)
    ' Set through the overridable property, so a derived class's Cancel setter already runs
    ' during base construction.
    Cancel = bcancel
  End Sub

  ''' <summary>
  ''' Beim Ereignis 'Sensors.SensorAdding', 'Sensors.SensorRemoving', 'Devices.DeviceAdding' und 'Device.DeviceRemoving'
  ''' Setzen, um die entsprechende Aktion zu unterbrechen.
  ''' </summary>
  ''' <value>true, um die Aktion abzubrechen, siehe oben.</value>
  Public Overridable Property Cancel() As Boolean
    Get
      Return _cancel
    End Get
    Set(value As Boolean)
      _cancel = value
    End Set
  End Property

End Class


''' <summary>
''' Basisklasse aller Sensor.Sensors und Sensor.Device Ereignisse.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class SensorEventArgs : Inherits SourceObjectEventArgs
  Public Overrides Function ToString() As String
    Return String.Format("{0}", _py.ToString)
  End Function
  Public Sub New(py As Py)
    MyBase.New(py)
  End Sub
  'properties
  ''' <summary>
  ''' Instanz des Sensor.
  ''' </summary>
  Public Overridable ReadOnly Property Sensor() As Sensor
    Get
      ' CType throws InvalidCastException when _py is a Py of another type, and returns Nothing
      ' when _py is Nothing.
      Return CType(_py, Sensor)
    End Get
  End Property
End Class
''' <summary>
''' Basisklasse aller Device.Device Ereignisse.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public MustInherit Class DeviceEventArgs : Inherits SourceObjectEventArgs
  Public Sub New(py As Py)
    MyBase.New(py)
  End Sub
  ''' <summary>
  ''' Instanz des Device.
  ''' </summary>
  Public Overridable ReadOnly Property Device() As Device
    Get
      ' Same cast rule as SensorEventArgs.Sensor: another Py type throws, and Nothing stays
      ' Nothing.
      Return CType(_py, Device)
    End Get
  End Property
End Class
