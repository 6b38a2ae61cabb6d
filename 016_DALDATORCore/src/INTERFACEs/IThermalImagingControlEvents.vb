' Declares the control's change notifications on top of seven inherited event interfaces. Most
' changes follow a fixed triple: an event, a delegate whose signature matches the On method, and
' an On method that takes only the event data. Thermo buffer events carry ThermoBufferEventArgs,
' while the thirteen other changes declared here carry System.EventArgs.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.EventArgs
Imports DALDATOR.Core.Events

Namespace INTERFACEs
Public Interface IThermalImagingControlEvents
    Inherits IGrabberControlEvents, IFrameSpotEvents, IPalettesEvents, IThermoFrameEvent, ILUTsTEvents, IFrameRecordEvent, IROIEvent

    ''' <summary>
    ''' Unlike the rest, this event has no delegate and no E prefix.
    ''' </summary>
    Event _ActiveThermoBufferChanged(ByVal sender As Object, ByVal e As ThermoBufferEventArgs)
    Sub OnActiveThermoBufferChanged(ByVal e As ThermoBufferEventArgs)
    ''' <summary>
    ''' Carries ThermoBufferEventArgs, like _ActiveThermoBufferChanged above.
    ''' </summary>
    Event _EThermoAvailable(ByVal sender As Object, ByVal e As ThermoBufferEventArgs)
    Delegate Sub OnThermoAvailableDelegate(ByVal e As ThermoBufferEventArgs)
    Sub OnThermoAvailable(ByVal e As ThermoBufferEventArgs)

    ''' <summary>
    ''' RaiseEvent works only inside the declaring class, so the public On methods are how outside
    ''' code can ask for a notification.
    ''' </summary>
    Event _EThermalImagingEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnThermalImagingEnabledChangedDelegate(ByVal e As System.EventArgs)
    Sub OnThermalImagingEnabledChanged(ByVal e As System.EventArgs)

    Event _ESpotTemperatureChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnSpotTemperatureChangedDelegate(ByVal e As System.EventArgs)
    Sub OnSpotTemperatureChanged(ByVal e As System.EventArgs)

    Event _ESpotPercentageChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnSpotPercentageChangedDelegate(ByVal e As System.EventArgs)
    Sub OnSpotPercentageChanged(ByVal e As System.EventArgs)

    Event _EDisplayOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnDisplayOptionChangedDelegate(ByVal e As System.EventArgs)
    Sub OnDisplayOptionChanged(ByVal e As System.EventArgs)

    Event _ESpotLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnSpotLocationChangedDelegate(ByVal e As System.EventArgs)
    Sub OnSpotLocationChanged(ByVal e As System.EventArgs)

    Event _ESpotDiameterChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnSpotDiameterChangedDelegate(ByVal e As System.EventArgs)
    Sub OnSpotDiameterChanged(ByVal e As System.EventArgs)

    Event _ETemperatureSubRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnTemperatureSubRangeChangedDelegate(ByVal e As System.EventArgs)
    Sub OnTemperatureSubRangeChanged(ByVal e As System.EventArgs)

    Event _EPixelBrightnessRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnPixelBrightnessRangeChangedDelegate(ByVal e As System.EventArgs)
    Sub OnPixelBrightnessRangeChanged(ByVal e As System.EventArgs)

    Event _EInfraWinOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnInfraWinOptionChangedDelegate(ByVal e As System.EventArgs)
    Sub OnInfraWinOptionChanged(ByVal e As System.EventArgs)

    Event _EPyrometerSubRangeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnPyrometerSubRangeChangedDelegate(ByVal e As System.EventArgs)
    Sub OnPyrometerSubRangeChanged(ByVal e As System.EventArgs)

    Event _ESaveImageSequenceEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnSaveImageSequenceEnabledChangedDelegate(ByVal e As System.EventArgs)
    Sub OnSaveImageSequenceEnabledChanged(ByVal e As System.EventArgs)

    Event _EThermalRangeModeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnThermalRangeModeChangedDelegate(ByVal e As System.EventArgs)
    Sub OnThermalRangeModeChanged(ByVal e As System.EventArgs)

    Event _ERadEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Delegate Sub OnRadEnabledChangedDelegate(ByVal e As System.EventArgs)
    Sub OnRadEnabledChanged(ByVal e As System.EventArgs)

End Interface
End Namespace
