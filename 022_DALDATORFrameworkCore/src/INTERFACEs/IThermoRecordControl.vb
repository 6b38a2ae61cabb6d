' Joins the frame record control and thermo record contracts, adding a factory and getter for an
' inner record.
Imports DALDATOR.Framework.Core.Classes


Namespace INTERFACEs

  Public Interface IThermoRecordControl
    Inherits INTERFACEs.IFrameRecordControl
    Inherits INTERFACEs.IThermoRecord

    Function CreateThermoRecord() As INTERFACEs.IThermoRecord
    ReadOnly Property ThermoRecord() As INTERFACEs.IThermoRecord

  End Interface


End Namespace
