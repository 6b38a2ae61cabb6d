' Ties one thermo buffer to its frame buffer, spot frame and thermo frame, and to the thermal
' imaging control it is given through its setter and returns from its getter.
Imports System.ComponentModel

Imports DALDATOR.Framework.Core.Classes
Imports DALDATOR.Framework.Core.EventArgs



Namespace INTERFACEs


  ''' <summary>
  ''' Provides methods which maks possible to iterate thru erray.
  ''' </summary>
  Public Interface IThermoBuffer

    Inherits INTERFACEs.IBaseClassEx

    Sub SetThermalImagingControl(vThermalImagingControl As IThermalImagingControl)

    ReadOnly Property FrameBuffer() As IFrameBuffer
    ReadOnly Property ThermalImagingControl() As IThermalImagingControl

    ReadOnly Property FrameSpotImpl() As IFrameSpot
    ReadOnly Property ThermoFrameImpl() As IThermoFrame

  End Interface


End Namespace
