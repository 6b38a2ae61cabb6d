Imports System.ComponentModel

Imports DALDATOR.Framework.Core.Structures

Namespace INTERFACEs


  ''' <summary>
  ''' ExpandableObjectConverter lets a property grid expand this object's members. The interface
  ''' combines the function, property and event parts of long-range evaluation.
  ''' </summary>
  <TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Interface IThermalLongRange
    Inherits IThermalLongRangeFunction
    Inherits IThermalLongRangeProperty
    Inherits IThermalLongRangeEvent
    Inherits INTERFACEs.IBaseClassEx

    ''' <summary>
    ''' This accepts another IThermalLongRange, which is read back through ThermalLongRangeImpl.
    ''' </summary>
    Sub SetThermalLongRange(value As [IThermalLongRange])

    ReadOnly Property ThermalLongRangeImpl() As [IThermalLongRange]

    ''' <summary>
    ''' Check IsDisposed before calling members on an instance that may already be disposed.
    ''' </summary>
    ReadOnly Property IsDisposed() As Boolean

  End Interface

  Public Interface IThermalLongRangeEvent

    ''' <summary>
    ''' This follows the delegate, event and On... triple. The On method takes only EventArgs, so
    ''' the implementation supplies the sender when raising _EEnabledChanged.
    ''' </summary>
    Delegate Sub OnEnabledChangedDelegate(e As System.EventArgs)

    Event _EEnabledChanged(sender As Object, e As System.EventArgs)

    Sub OnEnabledChanged(e As System.EventArgs)

  End Interface


  Public Interface IThermalLongRangeFunction

    Sub SetData(value As ThermalLongRangeData)
    ''' <summary>
    ''' Enabling needs the imaging control as well as the flag, so the control must exist before
    ''' long range is switched on.
    ''' </summary>
    Sub SetEnabled(value As Boolean, vThermalImagingControl As IThermalImagingControl)

    Sub Thermalize(vThermalImagingControl As IThermalImagingControl, vRangeLut As Range)

    ''' <summary>
    ''' Thermalize is split into Begin, Buffer and End stages. Each has a ByRef ThermalLongRangeData
    ''' overload, through which the callee may change the caller's data, and a parameterless
    ''' overload.
    ''' </summary>
    Sub ThermalizeBegin(ByRef vData As ThermalLongRangeData)

    Sub ThermalizeBegin()

    Sub SetFrameRateEnhanced(value As [Boolean])

    Sub SetThermalFrameClearedByInterrupt(value As [Boolean])

    Sub SetProgressVisibility(value As [Boolean])

    Sub ThermalizeBuffer(ByRef vData As ThermalLongRangeData)

    Sub ThermalizeBuffer()
    Sub SetGrayThermalSupported(value As [Boolean])


    Sub ThermalizeEnd(vThermalImagingControl As IThermalImagingControl, ByRef vData As ThermalLongRangeData)

    Sub ThermalizeEnd(vThermalImagingControl As IThermalImagingControl)

    ''' <summary>
    ''' This builds a byte index array for the given temperature range.
    ''' </summary>
    Function CalTempIndexArray(vRangeT As Range) As Byte()

    Sub CheckAdjustmentParamOnTrack(vThermalImagingControl As IThermalImagingControl)

    Sub AdjustThermaImagingParam(vThermalImagingControl As IThermalImagingControl)
    Sub AdjustBaudrate(vThermalImagingControl As IThermalImagingControl)
    '''<summary>
    ''' Sets FrameRateCache in Thermal Long Range
    ''' </summary>
    Sub SetFrameRateCache(value As [Double])
    ''' <summary>
    ''' This stops a scan in progress. ThermalFrameClearedByInterrupt reports whether the frame was
    ''' cleared by such an interrupt.
    ''' </summary>
    Sub InterruptScan()
  End Interface

  ''' <summary>
  ''' Read side of the long-range state. Apart from Synchronized, values change only through the
  ''' setters in IThermalLongRangeFunction.
  ''' </summary>
  Public Interface IThermalLongRangeProperty


    '''<summary>
    ''' Gets Data 
    ''' </summary>
    ReadOnly Property Data() As ThermalLongRangeData

    '''<summary>
    ''' Gets ThermalLongRangeEnabled 
    ''' </summary>
    ReadOnly Property Enabled() As Boolean

    ''' <summary>
    ''' This is set by SetFrameRateEnhanced. GrayThermalSupported and ProgressVisibility likewise
    ''' mirror their Set... methods.
    ''' </summary>
    ReadOnly Property FrameRateEnhanced() As Boolean

    ReadOnly Property GrayThermalSupported() As [Boolean]

    '''<summary>
    ''' ThermalFrameClearedByInterrupt
    ''' </summary>
    ReadOnly Property ThermalFrameClearedByInterrupt() As Boolean

    ReadOnly Property ProgressVisibility() As Boolean

    '''<summary>
    ''' Gets Synchronized 
    ''' </summary>
    Property Synchronized() As [Boolean]


    ''' <summary>
    '''Gets RangeOnTrack 
    ''' </summary>
    ReadOnly Property RangeOnTrack() As [Boolean]

    '''<summary>
    ''' Gets RangeOVER
    ''' </summary>
    ReadOnly Property RangeOVER() As [Boolean]

    '''<summary>
    ''' Gets RangeUPPER
    ''' </summary>
    ReadOnly Property RangeUPPER() As [Boolean]

    '''<summary>
    ''' Gets RangeUNDER
    ''' </summary>
    ReadOnly Property RangeUNDER() As [Boolean]

    '''<summary>
    ''' Gets RangeLOW
    ''' </summary>
    ReadOnly Property RangeLOW() As [Boolean]

    '''<summary>
    ''' Gets Emissivity
    ''' </summary>
    ReadOnly Property Emissivity() As Int32

    '''<summary>
    ''' Gets EmissivityErr
    ''' </summary>
    '''<value>EmissivityErr as Boolean</value>
    ReadOnly Property EmissivityErr() As Boolean

    '''<summary>
    ''' Gets EmissivityOnTrack
    ''' </summary>
    '''<value>EmissivityOnTrack as Boolean</value>
    '''<remarks>Emissivity setting is on track if isTimeout = false and difference between emissivity and pixel temperature is smaller than 10K</remarks>
    ReadOnly Property EmissivityOnTrack() As [Boolean]

    '''<summary>
    ''' Gets AdjustmentOnTrack 
    ''' </summary>
    ReadOnly Property AdjustmentOnTrack() As Boolean

    '''<summary>
    ''' Gets AdjustmentWAIT 
    ''' </summary>
    ReadOnly Property AdjustmentWAIT() As Boolean

    ''' <summary>
    ''' Gets FrameRateCache in ThermalLongRange
    ''' </summary>
    ReadOnly Property FrameRateCache() As [Double]
  End Interface

End Namespace
