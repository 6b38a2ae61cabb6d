' Holds the sensors of one Device and passes its add and remove notifications to that device.
' Setting Device moves the SensorAdded and SensorRemoved handlers from the old device to the new
' one and assigns the new device to every sensor. Add and Remove keep each sensor's Device in step
' and raise the events, and an add cancelled by a handler is undone. The disposal hooks are
' overridden as empty.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("{ToString}")> _
Public Class SensorCollection
    Inherits PyCollection(Of Sensor)

    ''' <summary>
    ''' The owning device. It changes only through the Device setter, which checks the _legalset
    ''' flag first.
    ''' </summary>
    Private _device As Device

    ''' <summary>
    ''' Empty override, so the base class's disposed handling does not run for this collection.
    ''' </summary>
    Protected Friend Overrides Sub OnDisposed(ByVal e As System.EventArgs)
    End Sub

    Public Event SensorAdded(ByVal sender As Object, ByVal e As SensorAddedEventArgs)

    ''' <summary>
    ''' Returns the same args after raising the event, so Add can read a Cancel set by a handler.
    ''' </summary>
    Protected Overridable Function OnSensorAdded(ByVal e As SensorAddedEventArgs) As SensorAddedEventArgs
        RaiseSensorAdded(e)
        Return e
    End Function

    Public Overridable Sub RaiseSensorAdded(ByVal e As SensorAddedEventArgs)
        RaiseEvent SensorAdded(Me, e)
    End Sub

    Public Event SensorRemoved(ByVal sender As Object, ByVal e As SensorRemovedEventArgs)

    Protected Overridable Sub OnSensorRemoved(ByVal e As SensorRemovedEventArgs)
        RaiseSensorRemoved(e)
    End Sub

    Public Overridable Sub RaiseSensorRemoved(ByVal e As SensorRemovedEventArgs)
        RaiseEvent SensorRemoved(Me, e)
    End Sub

    ''' <summary>
    ''' Empty override, so no base disposing work runs for this collection.
    ''' </summary>
    Protected Overrides Sub Disposing()
    End Sub

    ''' <summary>
    ''' Reads through Device directly, so it throws NullReferenceException while no device is set.
    ''' </summary>
    Public Overridable ReadOnly Property DeviceNumber As UInteger
        <DebuggerNonUserCode()>
        Get
            Return Me.Device.DeviceNumber
        End Get
    End Property

    Public ReadOnly Property FirstSensor As Sensor
        <DebuggerNonUserCode()>
        Get
            Return FirstItem
        End Get
    End Property

    Public ReadOnly Property LastSensor As Sensor
        <DebuggerNonUserCode()>
        Get
            Return LastItem
        End Get
    End Property

    ''' <summary>
    ''' Read-only positional indexer that reads through MyBase.Item.
    ''' </summary>
    Default Public Shadows ReadOnly Property Sensor(ByVal i As Integer) As Sensor
        <DebuggerNonUserCode()>
        Get
            Return MyBase.Item(i)
        End Get
    End Property

    ''' <summary>
    ''' The setter passes the _legalset flag to CheckIllegalAccess before anything changes.
    ''' Assigning the same device does nothing. Handlers are unbound while _device still holds the
    ''' old device and then bound to the new one.
    ''' </summary>
    Public Overridable Property Device As Device
        <DebuggerNonUserCode()>
        Get
            Return _device
        End Get
        Set(ByVal value As Device)
            DALDATOR.Devices.Exceptions.Exceptions.CheckIllegalAccess(DALDATOR.Devices.Device._legalset)
            If _device IsNot value Then
                RemoveSensorCollectionEventsFromOldDevice()
                _device = value
                BindSensorCollectionEventsWithNewDevice()
                For Each sen As Sensor In Me
                    sen.Device = value
                Next
            End If
        End Set
    End Property

    Public Overridable ReadOnly Property DeviceCollection As DeviceCollection
        <DebuggerNonUserCode()>
        Get
            Dim devcol As DeviceCollection
            If Me.Device Is Nothing Then
                devcol = Nothing
            Else
                devcol = Me.Device.DeviceCollection
            End If
            Return devcol
        End Get
    End Property

    Protected Overridable Sub BindSensorCollectionEventsWithNewDevice()
        If Me.Device IsNot Nothing Then
            AddHandler SensorAdded, AddressOf Me.Device.Sensors_SensorAdded
            AddHandler SensorRemoved, AddressOf Me.Device.Sensors_SensorRemoved
        End If
    End Sub

    Protected Overridable Sub RemoveSensorCollectionEventsFromOldDevice()
        If Me.Device IsNot Nothing Then
            RemoveHandler SensorAdded, AddressOf Me.Device.Sensors_SensorAdded
            RemoveHandler SensorRemoved, AddressOf Me.Device.Sensors_SensorRemoved
        End If
    End Sub

    ''' <summary>
    ''' A handler's Cancel is undone through this class's Remove, so the sensor's Device is cleared
    ''' and SensorRemoved fires, unlike DeviceCollection.Add, which uses the base Remove.
    ''' </summary>
    Public Overrides Function Add(ByVal sen As Sensor, Optional ByVal andTryToConnectIt As Boolean = True, Optional ByVal throwExceptionOnFailedConnection As Boolean = False) As Boolean
        Dim added As Boolean
        If sen Is Nothing Then
            added = False
        Else
            DALDATOR.Devices.Device._legalset = True
            sen.Device = Me.Device
            DALDATOR.Devices.Device._legalset = False
            added = MyBase.Add(sen, andTryToConnectIt, throwExceptionOnFailedConnection)
            If added AndAlso OnSensorAdded(New SensorAddedEventArgs(sen, False)).Cancel Then
                added = Not Remove(sen)
            End If
        End If
        Return added
    End Function

    ''' <summary>
    ''' The sensor's Device is cleared without opening _legalset, and only when the base removal
    ''' succeeded.
    ''' </summary>
    Public Overrides Function Remove(ByVal sen As Sensor) As Boolean
        Dim removed As Boolean = MyBase.Remove(sen)
        If removed Then
            sen.Device = Nothing
            OnSensorRemoved(New SensorRemovedEventArgs(sen))
        End If
        Return removed
    End Function
End Class
