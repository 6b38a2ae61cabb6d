' Switch contact collection combining base collection, function, property and event contracts,
' with a settable inner collection and a disposed flag.
Imports System.ComponentModel

Namespace INTERFACEs

  <TypeConverter(GetType(ExpandableObjectConverter))>
  Public Interface ISwitchContactCollection
    Inherits IBaseCollectionClass
    Inherits ISwitchContactCollectionFunction
    Inherits ISwitchContactCollectionProperty
    Inherits ISwitchContactCollectionEvent

    Sub SetSwitchContactCollection(value As ISwitchContactCollection)
    ReadOnly Property IsDisposed As Boolean

  End Interface

End Namespace
