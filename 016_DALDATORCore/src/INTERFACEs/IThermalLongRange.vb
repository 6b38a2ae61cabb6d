' Combines long-range functions, properties and events with IBaseClassEx. SetThermalLongRange is
' the only writer of ThermalLongRangeImpl, and IsDisposed reports disposal.
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Events
Imports DALDATOR.Core.EventArgs

Namespace INTERFACEs
<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
Public Interface IThermalLongRange
    Inherits IThermalLongRangeFunction, IThermalLongRangeProperty, IThermalLongRangeEvent, IBaseClassEx


    Sub SetThermalLongRange(ByVal value As IThermalLongRange)
    ReadOnly Property ThermalLongRangeImpl() As IThermalLongRange
    ReadOnly Property IsDisposed() As Boolean

End Interface
End Namespace
