' Exposes the collection's sensor, device, parameter, loading and disposal notifications as
' events, each paired with an On method that reports the occurrence and a Raise method that fires
' it. Most On methods call their Raise partner at once, so handlers run synchronously on the
' calling thread before the On call returns. OnSensorRemoved and OnDisposed instead pass an
' Enums.EventName value and their arguments to QueueEvent, so their handlers run only when the
' matching Raise method is called. Both halves are overridable, letting a subclass intercept
' either the report or the firing.
Partial Public Class DeviceCollection
	Inherits PyCollection(Of Device)
	Implements System.Runtime.Serialization.ISerializable, DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject, Interfaces.IErrorHandler

#Region " Events "

	Public Event SensorRemoved As SensorRemovedEventHandler
	''' <summary>
	''' Unlike most On methods here, this does not raise SensorRemoved itself; it hands the
	''' arguments to QueueEvent tagged with Enums.EventName.SensorRemoved.
	''' </summary>
	Protected Overridable Sub OnSensorRemoved(ByVal e As SensorRemovedEventArgs)
		QueueEvent(Enums.EventName.SensorRemoved, e)
	End Sub
	''' <summary>
	''' This is Public, unlike the other Raise methods, so code outside the assembly can fire
	''' SensorRemoved; with no subscribers, RaiseEvent does nothing.
	''' </summary>
	Public Overridable Sub RaiseSensorRemoved(ByVal e As SensorRemovedEventArgs)
		RaiseEvent SensorRemoved(Me, e)
	End Sub


	Public Event PresentingData As PresentingDataEventHandler
	''' <summary>
	''' The On methods for immediate events forward straight to Raise, so overriding only the Raise
	''' method still changes what every On call produces.
	''' </summary>
	Protected Friend Overridable Sub OnPresentingData(e As PresentingDataEventArgs)
		RaisePresentingData(e)
	End Sub
	Protected Friend Overridable Sub RaisePresentingData(e As PresentingDataEventArgs)
		RaiseEvent PresentingData(Me, e)
	End Sub

	Public Event ParameterValueChanged As ParameterValueChangedEventHandler
	Protected Friend Overridable Sub OnParameterValueChanged(e As ParameterValueChangedEventArgs)
		RaiseParameterValueChanged(e)
	End Sub
	Protected Friend Overridable Sub RaiseParameterValueChanged(e As ParameterValueChangedEventArgs)
		RaiseEvent ParameterValueChanged(Me, e)
	End Sub

	Public Event LoadProgressed As LoadProgressedEventHandler
	Protected Friend Overridable Sub OnLoadProgressed(e As LoadProgressedEventArgs)
		RaiseLoadProgressed(e)
	End Sub
	Protected Friend Overridable Sub RaiseLoadProgressed(e As LoadProgressedEventArgs)
		RaiseEvent LoadProgressed(Me, e)
	End Sub

	Public Event SelectedParameterNumberChanged As SelectedParameterNumberChangedEventHandler
	Protected Friend Overridable Sub OnSelectedParameterNumberChanged(e As SelectedParameterNumberChangedEventArgs)
		RaiseSelectedParameterNumberChanged(e)
	End Sub
	Protected Friend Overridable Sub RaiseSelectedParameterNumberChanged(e As SelectedParameterNumberChangedEventArgs)
		RaiseEvent SelectedParameterNumberChanged(Me, e)
	End Sub

	Public Event SelectedParameterNumberChanging As SelectedParameterNumberChangingEventHandler
	Protected Friend Overridable Sub OnSelectedParameterNumberChanging(e As SelectedParameterNumberChangingEventArgs)
		RaiseSelectedParameterNumberChanging(e)
	End Sub
	Protected Friend Overridable Sub RaiseSelectedParameterNumberChanging(e As SelectedParameterNumberChangingEventArgs)
		RaiseEvent SelectedParameterNumberChanging(Me, e)
	End Sub

	Public Event LoadCompleted As LoadCompletedEventHandler
	Protected Friend Overridable Sub OnLoadCompleted(e As LoadCompletedEventArgs)
		RaiseLoadCompleted(e)
	End Sub
	Protected Friend Overridable Sub RaiseLoadCompleted(e As LoadCompletedEventArgs)
		RaiseEvent LoadCompleted(Me, e)
	End Sub

	Public Event ReadParameterCompleted As ReadParameterCompletedEventHandler
	Protected Friend Overridable Sub OnReadParameterCompleted(e As ReadParameterCompletedEventArgs)
		RaiseReadParameterCompleted(e)
	End Sub
	Protected Friend Overridable Sub RaiseReadParameterCompleted(e As ReadParameterCompletedEventArgs)
		RaiseEvent ReadParameterCompleted(Me, e)
	End Sub

	Public Event RunFunctionCompleted As RunFunctionCompletedEventHandler
	''' <summary>
	''' This shares the OnReadParameterCompleted name with the method above. Overload resolution on
	''' the argument type sends RunFunctionCompletedEventArgs here, and this method raises
	''' RunFunctionCompleted, not ReadParameterCompleted.
	''' </summary>
	Protected Friend Overridable Sub OnReadParameterCompleted(e As RunFunctionCompletedEventArgs)
		RaiseRunFunctionCompleted(e)
	End Sub
	Protected Friend Overridable Sub RaiseRunFunctionCompleted(e As RunFunctionCompletedEventArgs)
		RaiseEvent RunFunctionCompleted(Me, e)
	End Sub

	Public Event DeviceConnectFailed As DeviceConnectFailedEventHandler
	Protected Friend Overridable Sub OnDeviceConnectFailed(e As DeviceConnectFailedEventArgs)
		RaiseDeviceConnectFailed(e)
	End Sub
	Protected Friend Overridable Sub RaiseDeviceConnectFailed(e As DeviceConnectFailedEventArgs)
		RaiseEvent DeviceConnectFailed(Me, e)
	End Sub
	Public Event Connected As ConnectedEventHandler
	Protected Friend Overridable Sub OnConnected(e As ConnectedEventArgs)
		RaiseConnected(e)
	End Sub
	Protected Friend Overridable Sub RaiseConnected(e As ConnectedEventArgs)
		RaiseEvent Connected(Me, e)
	End Sub
	Public Event DeviceConnected As DeviceConnectedEventHandler
	Protected Friend Overridable Sub OnDeviceConnected(e As DeviceConnectedEventArgs)
		RaiseDeviceConnected(e)
	End Sub
	Protected Friend Overridable Sub RaiseDeviceConnected(e As DeviceConnectedEventArgs)
		RaiseEvent DeviceConnected(Me, e)
	End Sub
	Public Event DeviceDisconnected As DeviceDisconnectedEventHandler
	''' <summary>
	''' This overloads OnDeviceConnected by argument type: passing DeviceDisconnectedEventArgs lands
	''' here and raises DeviceDisconnected.
	''' </summary>
	Protected Friend Overridable Sub OnDeviceConnected(e As DeviceDisconnectedEventArgs)
		RaiseDeviceDisconnected(e)
	End Sub
	Protected Friend Overridable Sub RaiseDeviceDisconnected(e As DeviceDisconnectedEventArgs)
		RaiseEvent DeviceDisconnected(Me, e)
	End Sub

	Public Event SensorConnectFailed As SensorConnectFailedEventHandler
	Protected Friend Overridable Sub OnSensorConnectFailed(e As SensorConnectFailedEventArgs)
		RaiseSensorConnectFailed(e)
	End Sub
	Protected Friend Overridable Sub RaiseSensorConnectFailed(e As SensorConnectFailedEventArgs)
		RaiseEvent SensorConnectFailed(Me, e)
	End Sub
	Public Event SensorConnected As SensorConnectedEventHandler
	Protected Friend Overridable Sub OnSensorConnected(e As SensorConnectedEventArgs)
		RaiseSensorConnected(e)
	End Sub
	Protected Friend Overridable Sub RaiseSensorConnected(e As SensorConnectedEventArgs)
		RaiseEvent SensorConnected(Me, e)
	End Sub
	Public Event SensorDisconnected As SensorDisconnectedEventHandler
	''' <summary>
	''' This follows the same overload pattern: SensorDisconnectedEventArgs selects this
	''' OnSensorConnected, which raises SensorDisconnected.
	''' </summary>
	Protected Friend Overridable Sub OnSensorConnected(e As SensorDisconnectedEventArgs)
		RaiseSensorDisconnected(e)
	End Sub
	Protected Friend Overridable Sub RaiseSensorDisconnected(e As SensorDisconnectedEventArgs)
		RaiseEvent SensorDisconnected(Me, e)
	End Sub

	Public Event Disposed As DisposedEventHandler
	''' <summary>
	''' Because this overrides the PyCollection member, calls made through a PyCollection reference
	''' also land here. They are queued under Enums.EventName.Disposed rather than firing Disposed
	''' directly.
	''' </summary>
	Protected Friend Overrides Sub OnDisposed(e As EventArgs)
		QueueEvent(Enums.EventName.Disposed, e)
	End Sub
	''' <summary>
	''' Only this method fires Disposed. It carries plain EventArgs, so handlers receive nothing
	''' beyond the sender.
	''' </summary>
	Protected Friend Overridable Sub RaiseDisposed(e As EventArgs)
		RaiseEvent Disposed(Me, e)
	End Sub

#End Region

End Class
