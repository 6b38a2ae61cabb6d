' Sets the contract for a streaming measurement that is started, paused and stopped.
' MeasuringRunning and MeasuringPaused report its state, and each transition has a matching event.
' Port opening and closing, changes to the sample count, and arriving measurements are also raised
' as events, and MeasureAvailable carries MeasureAvailableEventArgs. The interface extends
' IDisposableEx and exposes an IDeviceManager.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
Public Interface IPointStreamMeasurement
    Inherits IDisposableEx

    Sub MeasuringStart()
    Sub MeasuringStop()
    Sub MeasuringPause()

    ReadOnly Property MeasuringRunning As Boolean
    ReadOnly Property MeasuringPaused As Boolean
    ReadOnly Property DeviceManager As IDeviceManager

#Region " EVENTs "
    Event MeasurementStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Event MeasurementStopped(ByVal sender As Object, ByVal e As System.EventArgs)
    Event MeasurementPaused(ByVal sender As Object, ByVal e As System.EventArgs)
    Event SampleCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event PortOpened(ByVal sender As Object, ByVal e As PortEventArgs)
    Event PortClosed(ByVal sender As Object, ByVal e As PortEventArgs)
    Event MeasureAvailable(ByVal sender As Object, ByVal e As MeasureAvailableEventArgs)

#End Region

End Interface
End Namespace
