' A reader control is itself a thermo reader and wraps another reader it creates; the reader tool
' adds tool and enabled-state contracts and a factory for its core tool.
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs

  Public Interface IThermoReaderControl
    Inherits INTERFACEs.IThermoReader

    Function CreateThermoReader() As INTERFACEs.IThermoReader
    ReadOnly Property ThermoReader() As INTERFACEs.IThermoReader

  End Interface

  Public Interface IThermoReaderTool
    Inherits ITool
    Inherits IToolEnabledProperty

    Sub SetThermoReader(value As INTERFACEs.IThermoReader)
    ReadOnly Property ThermoReader() As INTERFACEs.IThermoReader


    Function CreateToolThermoStreamReaderCore() As IThermoReaderTool

  End Interface


End Namespace
