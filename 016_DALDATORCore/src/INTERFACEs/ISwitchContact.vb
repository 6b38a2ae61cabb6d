' Combines switch contact functions, properties and events with IBaseClassEx. SetSwitchContact is
' the only writer of the read-only SwitchContact reference.
Namespace INTERFACEs
<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
Public Interface ISwitchContact
    Inherits ISwitchContactFunction, ISwitchContactProperty, ISwitchContactEvent, IBaseClassEx


    Sub SetSwitchContact(ByVal value As ISwitchContact)
    ReadOnly Property SwitchContact() As ISwitchContact

End Interface
End Namespace
