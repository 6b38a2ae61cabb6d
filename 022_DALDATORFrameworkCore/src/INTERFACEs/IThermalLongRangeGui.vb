' Splits the long-range thermal GUI contract into a setter group and a getter group, which the
' combined interface joins with the shared base contract.
Imports System.ComponentModel
Imports DALDATOR.Framework.Core.Structures


Namespace INTERFACEs

  ''' <summary>
  ''' The attribute lets a PropertyGrid expand properties typed as this interface.
  ''' </summary>
  <TypeConverter(GetType(ExpandableObjectConverter))> _
  Public Interface IThermalLongRangeGui
    Inherits IThermalLongRangeGuiFunction
    Inherits IThermalLongRangeGuiProperty
    Inherits IBaseClassEx

    ''' <summary>
    ''' Same signature as the setter inherited from the function group, so it shadows it; one method
    ''' can satisfy both through a multi-target Implements clause.
    ''' </summary>
    Sub SetThermalLongRangeGui(value As IThermalLongRangeGui)

    ReadOnly Property ThermalLongRangeGui() As [IThermalLongRangeGui]

    ReadOnly Property IsDisposed() As Boolean

  End Interface


  Public Interface IThermalLongRangeGuiFunction

    Sub SetThermalLongRangeGui(value As IThermalLongRangeGui)
    Sub SetThermalLongRangeImpl(value As IThermalLongRange)
    Sub SetThermalImagingControl(value As IThermalImagingControl)
    '''<summary>
    ''' Sets ThermalLongRangeSupported 
    ''' </summary>
    Sub SetThermalLongRangeEnabled(value As [Boolean])
  End Interface

  Public Interface IThermalLongRangeGuiProperty

    '''<summary>
    ''' Gets ThermalLongRangeGui 
    ''' </summary>
    ReadOnly Property ThermalLongRangeGui() As [IThermalLongRangeGui]

    '''<summary>
    ''' Gets ThermalLongRangeImpl 
    ''' </summary>
    ReadOnly Property ThermalLongRangeImpl() As [IThermalLongRange]

    '''<summary>
    ''' Gets RangeLut 
    ''' </summary>
    ReadOnly Property RangeLut() As Range

    '''<summary>
    ''' Gets RangeTs 
    ''' </summary>
    ReadOnly Property RangeTs() As Range

    ReadOnly Property ThermalRangeMode() As Enums.ThermalRangeMode

  End Interface

End Namespace
