' Combines the collection base with switch contact functions, properties and events.
' SetSwitchContactCollection takes another collection of the same type, and IsDisposed reports
' disposal.
Imports DALDATOR.Core.Events
Imports DALDATOR.Core.EventArgs


Namespace INTERFACEs
<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
Public Interface ISwitchContactCollection
    Inherits IBaseCollectionClass
    Inherits ISwitchContactCollectionFunction, ISwitchContactCollectionProperty, ISwitchContactCollectionEvent


    Sub SetSwitchContactCollection(ByVal value As ISwitchContactCollection)
    ReadOnly Property IsDisposed() As Boolean

End Interface
End Namespace
