' Splits long-range thermal handling into a command interface, a read-only state interface and
' GUI-facing interfaces. Each Set* method on IThermalLongRangeFunction has a matching read-only
' property on IThermalLongRangeProperty, so changes go in through the function side and are read
' back through the property side; Synchronized is the only settable property. Processing runs
' through ThermalizeBegin, ThermalizeBuffer and ThermalizeEnd, each offered with and without a
' ByRef ThermalLongRangeData, besides Thermalize. The GUI interfaces hold the long-range
' implementation, the imaging control and a GUI reference, and expose the ranges and range mode.
Imports System.ComponentModel
Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Structures

Namespace INTERFACEs
    Public Interface IThermalLongRangeFunction

        Sub SetData(ByVal value As ThermalLongRangeData)

        Sub SetEnabled( _
           ByVal value As Boolean, _
           ByVal vThermalImagingControl As IThermalImagingControl _
        )

        ''' <summary>
        ''' In real Time
        ''' </summary>
        ''' <param name="vRangeLut">Reference to RangeLut</param>
        Sub Thermalize( _
            ByVal vThermalImagingControl As IThermalImagingControl, _
            ByVal vRangeLut As Range _
        )

        ''' <summary>
        ''' ByRef lets the implementation write changed data back into the caller's variable; the
        ''' parameterless overload below takes no data at all.
        ''' </summary>
        Sub ThermalizeBegin(ByRef vData As ThermalLongRangeData)

        ''' <summary>
        ''' Is called at the beginning of each experiment
        ''' </summary>
        Sub ThermalizeBegin()

        Sub SetFrameRateEnhanced( _
           ByVal value As Boolean _
        )
        Sub SetThermalFrameClearedByInterrupt( _
            ByVal value As Boolean _
        )
        Sub SetProgressVisibility( _
            ByVal value As Boolean _
        )

        Sub ThermalizeBuffer(ByRef vData As ThermalLongRangeData)

        Sub ThermalizeBuffer()

        Sub SetGrayThermalSupported( _
           ByVal value As Boolean _
        )

        ''' <summary>
        ''' Takes the imaging control plus ByRef data, like ThermalizeBegin and ThermalizeBuffer;
        ''' the overload below passes only the control.
        ''' </summary>
        Sub ThermalizeEnd( _
            ByVal vThermalImagingControl As IThermalImagingControl, _
            ByRef vData As ThermalLongRangeData _
        )
        Sub ThermalizeEnd(ByVal vThermalImagingControl As IThermalImagingControl)

        Function CalTempIndexArray( _
            ByVal vRangeT As Range _
        ) As Byte()

        Sub CheckAdjustmentParamOnTrack(ByVal vThermalImagingControl As IThermalImagingControl)

        Sub AdjustThermaImagingParam(ByVal vThermalImagingControl As IThermalImagingControl)

        Sub AdjustBaudrate(ByVal vThermalImagingControl As IThermalImagingControl)

        Sub SetFrameRateCache( _
           ByVal value As Integer _
        )

        Sub InterruptScan()
    End Interface

    Public Interface IThermalLongRangeProperty
        ReadOnly Property Data() As ThermalLongRangeData

        ReadOnly Property Enabled() As Boolean

        ReadOnly Property FrameRateEnhanced() As Boolean

        ReadOnly Property GrayThermalSupported() As Boolean

        ReadOnly Property ThermalFrameClearedByInterrupt() As Boolean

        ReadOnly Property ProgressVisibility() As Boolean

        Property Synchronized() As Boolean

        ''' <summary>
        ''' These five range flags and the emissivity trio below also appear on the frame header
        ''' range and emissivity interfaces, so the same state can be stored with each recorded
        ''' frame.
        ''' </summary>
        ReadOnly Property RangeOnTrack() As Boolean
        ReadOnly Property RangeOVER() As Boolean
        ReadOnly Property RangeUPPER() As Boolean
        ReadOnly Property RangeUNDER() As Boolean
        ReadOnly Property RangeLOW() As Boolean

        ReadOnly Property Emissivity() As Integer

        ReadOnly Property EmissivityErr() As Boolean
        ReadOnly Property EmissivityOnTrack() As Boolean

        ReadOnly Property AdjustmentOnTrack() As Boolean
        ReadOnly Property AdjustmentWAIT() As Boolean

        ReadOnly Property FrameRateCache() As Integer

    End Interface

    ''' <summary>
    ''' ExpandableObjectConverter lets a PropertyGrid expand an instance into its own properties.
    ''' </summary>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Interface IThermalLongRangeGui
        Inherits IThermalLongRangeGuiFunction, IThermalLongRangeGuiProperty
        Inherits IBaseClassEx

        ''' <summary>
        ''' Redeclaring SetThermalLongRangeGui and ThermalLongRangeGui shadows the base interfaces'
        ''' members without removing them, so an implementing class must cover both, for example by
        ''' naming both in one Implements clause.
        ''' </summary>
        Sub SetThermalLongRangeGui(ByVal value As IThermalLongRangeGui)

        ReadOnly Property ThermalLongRangeGui() As IThermalLongRangeGui
        Overloads ReadOnly Property IsDisposed() As Boolean

    End Interface

    Public Interface IThermalLongRangeGuiFunction
        Sub SetThermalLongRangeGui(ByVal value As IThermalLongRangeGui)

        Sub SetThermalLongRangeImpl(ByVal value As IThermalLongRange)

        Sub SetThermalImagingControl(ByVal value As IThermalImagingControl)

        Sub SetThermalLongRangeEnabled( _
            ByVal value As Boolean _
        )
    End Interface

    Public Interface IThermalLongRangeGuiProperty
        ReadOnly Property ThermalLongRangeGui() As IThermalLongRangeGui

        ReadOnly Property ThermalLongRangeImpl() As IThermalLongRange

        ReadOnly Property RangeLut() As Range
        ReadOnly Property RangeTs() As Range
        ReadOnly Property ThermalRangeMode() As ThermalRangeMode

    End Interface

End Namespace
