Namespace INTERFACEs

  ''' <summary>
  ''' Abstract class containing shared members of ThermoRecord and ThermoReader.
  ''' </summary>
  Public Interface IThermoStream
    Inherits INTERFACEs.IDisposableEx

    ''' <summary>
    ''' Returns Header
    ''' </summary>
    ReadOnly Property ThermoHeader() As INTERFACEs.IThermoStreamHeader

    ''' <summary>
    ''' Gets ActiveState 
    ''' </summary>
    ReadOnly Property ActiveThermoFrame            As INTERFACEs.IThermoStreamFrame

  End Interface


End Namespace
