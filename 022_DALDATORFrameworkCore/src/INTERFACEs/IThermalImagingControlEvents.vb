Imports System.Drawing

Imports DALDATOR.Framework.Core.EventArgs

Namespace INTERFACEs
  ''' <summary>
  ''' Aggregates the grabber, spot, palette, thermo frame, LUT, record and ROI events. Each
  ''' notification below is a delegate, an event with a sender, and an On... method with only
  ''' EventArgs, which is where the event is raised.
  ''' </summary>
  Public Interface IThermalImagingControlEvents
    Inherits INTERFACEs.IGrabberControlEvents
    Inherits INTERFACEs.IFrameSpotEvents
    Inherits INTERFACEs.IPalettesEvents
    Inherits INTERFACEs.IThermoFrameEvent
    Inherits INTERFACEs.ILUTsTEvents
    Inherits INTERFACEs.IFrameRecordEvent
    Inherits INTERFACEs.IROIEvent

#Region "OnEvents Events"
    ''' <summary>
    ''' Raised after setting new SpotTemperature value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnSpotTemperatureChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new SpotTemperature value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ESpotTemperatureChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' System.EventArgs carries no data, so subscribers must read SpotTemperature after this event.
    ''' </summary>
    Sub OnSpotTemperatureChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new SpotPercentage value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnSpotPercentageChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new SpotPercentage value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ESpotPercentageChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' This follows SetSpotPercentage. The new value is read from SpotPercentage.
    ''' </summary>
    Sub OnSpotPercentageChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new DisplayAll, DisplaySpotFigure, DisplaySpotTemperature, DisplaySpotHotPixels, DisplaySpotBrightness and DisplayCursor value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnDisplayOptionChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new DisplayAll, DisplaySpotFigure, DisplaySpotTemperature, DisplaySpotHotPixels, DisplaySpotBrightness and DisplayCursor value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EDisplayOptionChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' One event covers every Display... flag, so a subscriber cannot tell which changed and must
    ''' re-read all of them.
    ''' </summary>
    Sub OnDisplayOptionChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new SpotLocation value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnSpotLocationChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised right after controls SpotLocation property.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ESpotLocationChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' This follows SetSpotLocation. The new point is read from SpotLocation.
    ''' </summary>
    Sub OnSpotLocationChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new SpotDiameter value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnSpotDiameterChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new SpotDiameter value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ESpotDiameterChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' This follows SetSpotDiameter. The new value is read from SpotDiameter.
    ''' </summary>
    Sub OnSpotDiameterChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new TemperatureSubRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnTemperatureSubRangeChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new TemperatureSubRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ETemperatureSubRangeChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' The new range is read from TemperatureSubRange. SetTemperatureSubRange is the setter on the
    ''' control.
    ''' </summary>
    Sub OnTemperatureSubRangeChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new PixelBrightnessRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnPixelBrightnessRangeChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new PixelBrightnessRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EPixelBrightnessRangeChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' IThermalImagingControl declares no setter for PixelBrightnessRange, so this change
    ''' originates inside the implementation.
    ''' </summary>
    Sub OnPixelBrightnessRangeChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new InfraWinOption value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnInfraWinOptionChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new InfraWinOption value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EInfraWinOptionChanged(sender As Object, e As System.EventArgs)
    Sub OnInfraWinOptionChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new PyrometerSubRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnPyrometerSubRangeChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new PyrometerSubRange value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EPyrometerSubRangeChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' This follows SetPyrometerSubRange. The new range is read from PyrometerSubRange.
    ''' </summary>
    Sub OnPyrometerSubRangeChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised when SaveImageSequenceEnabled changed
    ''' </summary>
    ''' <param name="e">As system EventArgs</param>
    Delegate Sub OnSaveImageSequenceEnabledChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised when SaveImageSequenceEnabled changed
    ''' </summary>
    ''' <param name="e">As system EventArgs</param>
    Event _ESaveImageSequenceEnabledChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' Raised when SaveImageSequenceEnabled changed
    ''' </summary>
    ''' <param name="e">As system EventArgs</param>
    Sub OnSaveImageSequenceEnabledChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting new ThermalRangeMode value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnThermalRangeModeChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new ThermalRangeMode value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EThermalRangeModeChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' No setter for ThermalRangeMode exists on the control, so this change originates inside the
    ''' implementation.
    ''' </summary>
    Sub OnThermalRangeModeChanged(e As System.EventArgs)

    ''' <summary>
    ''' Raised after setting ThermoReader.ThermoStreamHeader.RadEnabled.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnRadEnabledChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting ThermoReader.ThermoStreamHeader.RadEnabled.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _ERadEnabledChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' The flag lives on the reader's stream header, not on the control.
    ''' </summary>
    Sub OnRadEnabledChanged(e As System.EventArgs)
#End Region

#Region "ThermoBuffer Events"
    ''' <summary>
    ''' Raised when a new thermo buffer is available.
    ''' </summary>
    ''' <param name="e">As ThermoBufferEventArgs</param>
    Delegate Sub OnThermoAvailableDelegate(e As ThermoBufferEventArgs)
    ''' <summary>
    ''' Raised when a new thermo buffer is available.
    ''' </summary>
    ''' <param name="e">As ThermoBufferEventArgs</param>
    Event _EThermoAvailable(sender As Object, e As ThermoBufferEventArgs)
    ''' <summary>
    ''' Unlike the other notifications, the arguments carry the buffer in ThermoBufferEventArgs.
    ''' </summary>
    Sub OnThermoAvailable(e As ThermoBufferEventArgs)

    ''' <summary>
    ''' Raised after setting new activeThermoBuffer
    ''' </summary>
    ''' <param name="e">As ThermoBufferEventArgs</param>
    Event _ActiveThermoBufferChanged(sender As Object, e As ThermoBufferEventArgs)
    ''' <summary>
    ''' No delegate type is declared for this event, unlike the others in this interface.
    ''' </summary>
    Sub OnActiveThermoBufferChanged(e As ThermoBufferEventArgs)

#End Region

    ''' <summary>
    ''' Raised after setting new ThermalImagingEnabled value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Delegate Sub OnThermalImagingEnabledChangedDelegate(e As System.EventArgs)
    ''' <summary>
    ''' Raised after setting new ThermalImagingEnabled value.
    ''' </summary>
    ''' <param name="e">EventArgs</param>
    Event _EThermalImagingEnabledChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' This follows SetThermalImagingEnabled. The new value is read from ThermalImagingEnabled.
    ''' </summary>
    Sub OnThermalImagingEnabledChanged(e As System.EventArgs)

  End Interface
End Namespace
