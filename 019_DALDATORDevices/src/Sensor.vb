Imports System.ComponentModel

''' <summary>
''' Ein Sensor eines Pyrometers; er spricht über die Settings seines Geräts plus seine
''' Sensoradresse. Sein Gerät setzt die SensorCollection.
''' </summary>
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("{ToString}")>
Public Class Sensor : Inherits Py

  Private _device As Device

  Public Sub New(settings As Settings, header As API.Discover.DiscoverModule.header)
    MyBase.New(settings, header)
  End Sub
  Public Sub New(settings As Settings)
    MyBase.New(settings)
  End Sub

  Public Overridable Shadows Property Device As Device
    <DebuggerNonUserCode()> Get
      Return _device
    End Get
    Set(value As Device)
      _device = value
    End Set
  End Property

  ''' <summary>
  ''' A sensor belongs to the collection of its device; it cannot be set on the sensor.
  ''' </summary>
  Public Overrides Property DeviceCollection As DeviceCollection
    <DebuggerNonUserCode()> Get
      Return If(_device Is Nothing, Nothing, _device.DeviceCollection)
    End Get
    Set(value As DeviceCollection)
      Exceptions.Exceptions.CheckIllegalAccess(False)
    End Set
  End Property

  ''' <summary>
  ''' 1-based position among the sensors of the device.
  ''' </summary>
  Public Overrides ReadOnly Property SensorNumber As UInteger
    <DebuggerNonUserCode()> Get
      If _device Is Nothing Then Return 0
      Return CUInt(_device.Sensors.IndexOf(Me) + 1)
    End Get
  End Property
  Public Overrides ReadOnly Property DeviceNumber As UInteger
    <DebuggerNonUserCode()> Get
      If _device Is Nothing Then Return 0
      Return _device.DeviceNumber
    End Get
  End Property

  Public Overrides ReadOnly Property SaveToFileRunning As Boolean
    <DebuggerNonUserCode()> Get
      Return _device IsNot Nothing AndAlso _device.SaveToFileRunning
    End Get
  End Property
  Public Overrides ReadOnly Property LoadFromStreamRunning As Boolean
    <DebuggerNonUserCode()> Get
      Return _device IsNot Nothing AndAlso _device.LoadFromStreamRunning
    End Get
  End Property
  Public Overrides ReadOnly Property SaveToStreamRunning As Boolean
    <DebuggerNonUserCode()> Get
      Return _device IsNot Nothing AndAlso _device.SaveToStreamRunning
    End Get
  End Property

  ''' <summary>
  ''' Finds at the sensor are reported as finds of its device.
  ''' </summary>
  Protected Overrides Sub OnDiscoverFound(ByRef e As API.Discover.DiscoverModule.DiscoverFoundEventArgs)
    If _device IsNot Nothing Then _device.RaiseDiscoverFound(New DiscoverFoundEventArgs(_device, e))
  End Sub

  Protected Friend Overrides Sub OnException(ex As ExceptionEventArgs)
    If ex.Exception Is Nothing Then Exit Sub
    If _device IsNot Nothing Then
      _device.OnException(ex)
    Else
      Py.HandleUnhandledException(Me, ex)
    End If
  End Sub

  Public Overrides Function DisposeAsync() As Boolean
    Dispose()
    Return False
  End Function
  Protected Overrides Sub OnDisposingStarted()
  End Sub
  Protected Overrides Sub OnDisposePost()
  End Sub

End Class
