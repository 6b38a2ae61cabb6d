' A thermo frame holding an inner thermo frame, assigned by its setter and returned by its getter.
Imports DALDATOR.Framework.Core.Classes


Namespace INTERFACEs

  Public Interface IThermoFrameControl
    Inherits INTERFACEs.IThermoFrame

    Sub SetThermoFrameImpl(vThermoFrameImpl As INTERFACEs.IThermoFrame)

    ReadOnly Property ThermoFrameImpl() As INTERFACEs.IThermoFrame
  End Interface


End Namespace
