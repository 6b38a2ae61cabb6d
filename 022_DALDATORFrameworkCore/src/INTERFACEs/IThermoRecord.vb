' Extends frame recording with thermo stream writing: a stream header is set, frames are written
' as header and data pairs, and record data is taken from an imaging control.
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  ''' <summary>
  ''' Abstract class. Implements Record functionality.
  ''' </summary>
  Public Interface IThermoRecord
    Inherits INTERFACEs.IFrameRecord
    Inherits INTERFACEs.IThermoStream


    Sub WriteThermo(vThermoStreamFrameHeader As INTERFACEs.IThermoStreamFrameHeader, vThermoStreamFrameData As INTERFACEs.IThermoStreamFrameData)

    Function SetThermoRecordData(vThermalImagingControl As IThermalImagingControl) As [Boolean]

    Sub SetThermoStreamHeader(vThermoStreamHeader As INTERFACEs.IThermoStreamHeader)

  End Interface


End Namespace
