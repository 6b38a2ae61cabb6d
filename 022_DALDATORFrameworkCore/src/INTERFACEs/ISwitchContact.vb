' Combines the switch contact function, property and event contracts with IBaseClassEx, plus a
' settable inner ISwitchContact, and expands in property grids.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace INTERFACEs

  <TypeConverter(GetType(ExpandableObjectConverter))>
  Public Interface ISwitchContact
    Inherits ISwitchContactFunction
    Inherits ISwitchContactProperty
    Inherits ISwitchContactEvent
    Inherits IBaseClassEx

    Sub SetSwitchContact(value As ISwitchContact)
    ReadOnly Property SwitchContact As ISwitchContact


  End Interface

End Namespace
