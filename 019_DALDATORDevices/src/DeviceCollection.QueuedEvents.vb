' Collects the collection's events behind a two-step pattern: each On* method hands its event args
' to QueueEvent, tagged with a matching Enums.EventName, and a separate Raise* method fires the
' public event to subscribers. The discover handlers also keep the collection's discover state
' current before queueing: the running flag, the newest progress args, and the pending cancel and
' skip requests. Two Raise* methods act on the result after subscribers run. RaiseDeviceAdded
' removes a device whose add was cancelled, and RaiseException passes an unhandled exception to
' Py.HandleUnhandledException.
Partial Public Class DeviceCollection
	Inherits PyCollection(Of Device)
	Implements System.Runtime.Serialization.ISerializable
	Implements DoEventsGenerator.IDoEventsGenerator, DoEventsGenerator.IDoEventsGeneratorObject, Interfaces.IErrorHandler

#Region "  Locals  "

#End Region 'Locals

#Region "  Events  "

	Public Event DiscoverBegin As DiscoverBeginEventHandler
	Protected Overridable Sub RaiseDiscoverBegin(ByVal e As DiscoverBeginEventArgs)
		RaiseEvent DiscoverBegin(Me, e)
	End Sub
	''' <summary>
	''' Marks discovery as running before anything is queued. The discover module's args are wrapped
	''' in this collection's own DiscoverBeginEventArgs, so subscribers never receive the module's
	''' object.
	''' </summary>
	Protected Overridable Sub OnDiscoverBegin(ByRef e As API.Discover.DiscoverModule.DiscoverBeginEventArgs)
		_discoverrunning = True
		' queue this
		QueueEvent(Enums.EventName.DiscoverBegin, New DiscoverBeginEventArgs(e))
	End Sub

	Public Event DiscoverCompleted As DiscoverCompletedEventHandler
	Protected Overridable Sub RaiseDiscoverCompleted(ByVal e As DiscoverCompletedEventArgs)
		RaiseEvent DiscoverCompleted(Me, e)
	End Sub
	''' <summary>
	''' Clears all discover state so the next discovery starts clean: no stale progress args, no
	''' leftover cancel or skip request. SelectSourceObject and SelectParameterName then run before
	''' the completed event is queued.
	''' </summary>
	Protected Overridable Sub OnDiscoverCompleted(ByRef e As API.Discover.DiscoverModule.DiscoverCompletedEventArgs)
		_ediscprog = Nothing
		_discoverrunning = False
		_canceldiscoverpending = False
		_skipdiscoverpending = False
		' set object info
		SelectSourceObject()
		' set object info
		SelectParameterName()
		' queue this
		QueueEvent(Enums.EventName.DiscoverCompleted, New DiscoverCompletedEventArgs(e))
	End Sub

	Public Event DiscoverProgressed As DiscoverProgressedEventHandler
	Protected Overridable Sub RaiseDiscoverProgressed(ByVal e As DiscoverProgressedEventArgs)
		RaiseEvent DiscoverProgressed(Me, e)
	End Sub
	Protected Overridable Sub OnDiscoverProgressed(ByRef e As API.Discover.DiscoverModule.DiscoverProgressedEventArgs)
		' The wrapped copy is stored as the latest progress even when it is never queued. Cancel
		' and skip requests are written to the original e, not to this copy, so only e carries
		' them back to the discover module.
		Dim n As New DiscoverProgressedEventArgs(e)
		_ediscprog = n
		' check if we are cancelling, no point raising an event we know wont be listened to
		If CancelDiscoverPending Then
			e.CancelDiscover = True
		ElseIf SkipDiscoverPending Then
			' A skip applies once: the flag is cleared as soon as CancelSingle is set, so later
			' progress steps are queued normally.
			_skipdiscoverpending = False
			e.CancelSingle = True
		Else
			' queue this
			QueueEvent(Enums.EventName.DiscoverProgressed, n)
		End If
	End Sub

	Public Event MaskedChanged As MaskedChangedEventHandler
	Protected Overridable Sub OnMaskedChanged(ByVal e As MaskedChangedEventArgs)
		' queue this
		QueueEvent(Enums.EventName.MaskedChanged, e)
	End Sub
	Protected Overridable Sub RaiseMaskedChanged(ByVal e As MaskedChangedEventArgs)
		RaiseEvent MaskedChanged(Me, e)
	End Sub

	' Below events are related to the selected properties

	Public Event SelectedSourceObjectChanged As SelectedSourceObjectChangedEventHandler
	''' <summary>
	''' The selection events carry no extra logic; each one is queued under its own EventName.
	''' OnSelectedChanged takes plain EventArgs rather than a dedicated args type.
	''' </summary>
	Protected Overridable Sub OnSelectedSourceObjectChanged(ByVal e As SelectedSourceObjectChangedEventArgs)
		' queue this
		QueueEvent(Enums.EventName.SelectedSourceObjectChanged, e)
	End Sub
	Protected Overridable Sub RaiseSelectedSourceObjectChanged(ByVal e As SelectedSourceObjectChangedEventArgs)
		RaiseEvent SelectedSourceObjectChanged(Me, e)
	End Sub

	Public Event SelectedDeviceNumberChanged As SelectedDeviceNumberChangedEventHandler
	Protected Overridable Sub OnSelectedDeviceNumberChanged(ByVal e As SelectedDeviceNumberChangedEventArgs)
		' queue this
		QueueEvent(Enums.EventName.SelectedDeviceNumberChanged, e)
	End Sub
	Protected Overridable Sub RaiseSelectedDeviceNumberChanged(ByVal e As SelectedDeviceNumberChangedEventArgs)
		RaiseEvent SelectedDeviceNumberChanged(Me, e)
	End Sub

	Public Event SelectedSensorNumberChanged As SelectedSensorNumberChangedEventHandler
	Protected Overridable Sub OnSelectedSensorNumberChanged(ByVal e As SelectedSensorNumberChangedEventArgs)
		' queue this
		QueueEvent(Enums.EventName.SelectedSensorNumberChanged, e)
	End Sub
	Protected Overridable Sub RaiseSelectedSensorNumberChanged(ByVal e As SelectedSensorNumberChangedEventArgs)
		RaiseEvent SelectedSensorNumberChanged(Me, e)
	End Sub

	Public Event SelectedParameterChanged As SelectedParameterChangedEventHandler
	Protected Overridable Sub OnSelectedParameterChanged(ByVal e As SelectedParameterChangedEventArgs)
		' queue this
		QueueEvent(Enums.EventName.SelectedParameterChanged, e)
	End Sub
	Protected Overridable Sub RaiseSelectedParameterChanged(ByVal e As SelectedParameterChangedEventArgs)
		RaiseEvent SelectedParameterChanged(Me, e)
	End Sub

	Public Event SelectedChanged As SelectedChangedEventHandler
	Protected Overridable Sub OnSelectedChanged(ByVal e As EventArgs)
		' queue this
		QueueEvent(Enums.EventName.SelectedChanged, e)
	End Sub
	Protected Overridable Sub RaiseSelectedChanged(ByVal e As EventArgs)
		RaiseEvent SelectedChanged(Me, e)
	End Sub

	' End Selected Events

	' Below are the standard Diag events

	Public Event EventQueued As EventQueuedEventHandler
	''' <summary>
	''' These four diagnostic Raise* methods implement IDoEventsGeneratorObject and fire their
	''' events directly, with no call to QueueEvent.
	''' </summary>
	Public Overridable Sub RaiseEventQueued(ByVal e As RaiseEventArgs) Implements DoEventsGenerator.IDoEventsGeneratorObject.RaiseEventQueued
		RaiseEvent EventQueued(Me, e)
	End Sub
	Public Event EventRaised As EventRaisedEventHandler
	Public Overridable Sub RaiseEventRaised(ByVal e As RaiseEventArgs) Implements DoEventsGenerator.IDoEventsGeneratorObject.RaiseEventRaised
		RaiseEvent EventRaised(Me, e)
	End Sub
	Public Event EventRaising As EventRaisingEventHandler
	Public Overridable Sub RaiseEventRaising(ByVal e As RaiseEventArgs) Implements DoEventsGenerator.IDoEventsGeneratorObject.RaiseEventRaising
		RaiseEvent EventRaising(Me, e)
	End Sub
	Public Event EventModeChanged As EventModeChangedEventHandler
	Public Overridable Sub RaiseEventModeChanged(ByVal e As EventArgs) Implements DoEventsGenerator.IDoEventsGeneratorObject.RaiseEventModeChanged
		RaiseEvent EventModeChanged(Me, e)
	End Sub
	Public Event Exception As ExceptionEventHandler
	''' <summary>
	''' Declared Protected Friend so code elsewhere in the assembly can report an exception. It goes
	''' through the same queue as every other event.
	''' </summary>
	Protected Friend Overridable Sub OnException(ByVal e As ExceptionEventArgs)
		' intercept this event
		QueueEvent(Enums.EventName.Exception, e)
	End Sub
	''' <summary>
	''' Subscribers get the first chance at the exception. Only when none of them sets Handled does
	''' Py.HandleUnhandledException receive it.
	''' </summary>
	Public Overridable Sub RaiseException(ByVal e As ExceptionEventArgs)
		' raise the event
		RaiseEvent [Exception](Me, e)
		' if unhandled,
		If Not e.Handled Then
			' process it here
			Py.HandleUnhandledException(Me, e)
		End If
	End Sub

	Public Event DeviceAdded As DeviceAddedEventHandler
	''' <summary>
	''' Queues the add and returns the same args object it was given.
	''' </summary>
	Protected Overridable Function OnDeviceAdded(ByVal e As DeviceAddedEventArgs) As DeviceAddedEventArgs
		QueueEvent(Enums.EventName.DeviceAdded, e)
		Return e
	End Function
	Public Overridable Sub RaiseDeviceAdded(ByVal e As DeviceAddedEventArgs)
		RaiseEvent DeviceAdded(Me, e)
		' A Cancel set by any DeviceAdded handler takes the device back out of the collection, so
		' the add is undone after the event has been raised.
		If e.Cancel Then Remove(e.Device)
	End Sub

	Public Event DeviceRemoved As DeviceRemovedEventHandler
	Protected Overridable Sub OnDeviceRemoved(ByVal e As DeviceRemovedEventArgs)
		QueueEvent(Enums.EventName.DeviceRemoved, e)
	End Sub
	Public Overridable Sub RaiseDeviceRemoved(ByVal e As DeviceRemovedEventArgs)
		RaiseEvent DeviceRemoved(Me, e)
	End Sub

	Public Event SensorAdded As SensorAddedEventHandler
	Protected Overridable Sub OnSensorAdded(ByVal e As SensorAddedEventArgs)
		QueueEvent(Enums.EventName.SensorAdded, e)
	End Sub
	Public Overridable Sub RaiseSensorAdded(ByVal e As SensorAddedEventArgs)
		RaiseEvent SensorAdded(Me, e)
	End Sub

#End Region 'Events

End Class
