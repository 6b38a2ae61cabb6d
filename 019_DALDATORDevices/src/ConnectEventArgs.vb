' Event data for connect, connect-failure and disconnect notifications, each carrying the Device
' or Sensor involved as its Py source held by SourceObjectEventArgs. Three general classes accept
' any Py. Each has a Device subclass and a Sensor subclass whose constructor accepts only that
' type and whose typed property casts the stored source back. The connect subclasses read the
' field _py directly, while the failure and disconnect subclasses go through the overridable
' SourceObject property. The failure classes also pass on the source's
' ReadSupportedParameterErrorMessage.
Imports System.ComponentModel
Imports System.Security.Permissions


''' <summary>
''' Daten des Ereignisses "DeviceDriver.SensorConnected".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class ConnectedEventArgs : Inherits SourceObjectEventArgs

  ''' <param name="py">Instance.</param>
  Public Sub New(py As Py)
    ' Stores the source in the inherited field _py and keeps nothing else, so the subclasses'
    ' typed properties derive everything from it.
    MyBase.New(py)
  End Sub
End Class

''' <summary>
''' Device_.Connected == DeviceDriver_.DeviceConnected.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceConnectedEventArgs : Inherits ConnectedEventArgs

  Public Overrides Function ToString() As String
    ' Shows just the device's own text, read through the shadowing Device property below.
    Return String.Format("{0}", Device.ToString)
  End Function

  ''' <summary>
  ''' Ereignis.
  ''' </summary>
  ''' <param name="dev">Instance.</param>
  Public Sub New(ByVal dev As Device)
    ' Taking only a Device here is what lets the Device property cast _py without a type check.
    MyBase.New(dev)
  End Sub
  ''' <summary>
  ''' Shadows hides any inherited member of the same name, so callers holding a base-typed reference
  ''' do not reach this property; the cast throws InvalidCastException if _py holds something other
  ''' than a Device.
  ''' </summary>
  Public Overridable Shadows ReadOnly Property Device() As Device
    Get
      Return CType(_py, Device)
    End Get
  End Property
End Class
''' <summary>
''' SensorConnectedEventArgs.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorConnectedEventArgs : Inherits ConnectedEventArgs

  Public Overrides Function ToString() As String
    Return String.Format("{0}", Sensor.ToString)
  End Function

  ''' <param name="sen">Instance.</param>
  Public Sub New(sen As Sensor)
    MyBase.New(sen)
  End Sub
  ''' <summary>
  ''' Same pattern as Device above: the constructor admits only a Sensor, so this cast of _py
  ''' succeeds for every instance built through it.
  ''' </summary>
  Public Overridable Shadows ReadOnly Property Sensor() As Sensor
    Get
      Return CType(_py, Sensor)
    End Get
  End Property

End Class
''' <summary>
''' Daten des Ereignisses "DeviceDriver.ConnectFailed".
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class ConnectFailedEventArgs : Inherits SourceObjectEventArgs

  Public Sub New(ByVal py As Py)
    MyBase.New(py)
  End Sub

End Class
''' <summary>
''' Device_.ConnectFailed.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceConnectFailedEventArgs : Inherits ConnectFailedEventArgs

  Public Sub New(dev As Device)
    MyBase.New(dev)
  End Sub
  Public ReadOnly Property Device() As Device
    Get
      ' Reads through the overridable SourceObject rather than _py, so a subclass overriding
      ' SourceObject changes what is cast here.
      Return CType(Me.SourceObject, Device)
    End Get
  End Property
  Public ReadOnly Property ReadSupportedParameterErrorMessage() As String
    Get
      ' Yields Nothing instead of throwing when there is no source; the message is read from the
      ' source each time the property is accessed, not copied at construction.
      If SourceObject Is Nothing Then Return Nothing
      Return SourceObject.ReadSupportedParameterErrorMessage
    End Get
  End Property

End Class
''' <summary>
'''  Sensor.ConnectFailed.
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorConnectFailedEventArgs : Inherits ConnectFailedEventArgs

  Public Sub New(sen As Sensor)
    MyBase.New(sen)
  End Sub
  Public ReadOnly Property Sensor() As Sensor
    Get
      Return CType(Me.SourceObject, Sensor)
    End Get
  End Property
  Public ReadOnly Property ReadSupportedParameterErrorMessage() As String
    Get
      ' Same guard and live read as the device variant above.
      If SourceObject Is Nothing Then Return Nothing
      Return SourceObject.ReadSupportedParameterErrorMessage
    End Get
  End Property

End Class
''' <summary>
''' Daten der Ereignisse "DeviceDriver.Disconnected", "SensorSensors.Disconnected" und Sensor.Disconnected.
''' <seeDeviceDriver></seeDeviceDriver>
''' <seeSensors></seeSensors>
''' <seeSensor></seeSensor>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DisconnectedEventArgs : Inherits SourceObjectEventArgs

  ''' <param name="py">Instance.</param>
  Public Sub New(py As Py)
    MyBase.New(py)
  End Sub

End Class
''' <summary>
''' Device.Disconnected, empfängt dieses Ereignis.
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class DeviceDisconnectedEventArgs : Inherits DisconnectedEventArgs
  Public Sub New(dev As Device)
    MyBase.New(dev)
  End Sub

  Public ReadOnly Property Device() As Device
    Get
      ' The constructor only admits a Device, so this cast of SourceObject holds unless
      ' SourceObject is overridden.
      Return CType(SourceObject, Device)
    End Get
  End Property
End Class

''' <summary>
''' Sensor.Disconnected, SensorDisconnectedEventArgs.
''' <seeDeviceDriver></seeDeviceDriver>
''' </summary>
<Serializable()> <System.Diagnostics.DebuggerDisplay("{ToString}")> <System.Diagnostics.DebuggerNonUserCode> _
Public Class SensorDisconnectedEventArgs : Inherits DisconnectedEventArgs
  Public Sub New(sen As Sensor)
    MyBase.New(sen)
  End Sub
  Public ReadOnly Property Sensor() As Sensor
    Get
      Return CType(SourceObject, Sensor)
    End Get
  End Property
End Class
