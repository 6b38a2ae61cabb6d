Namespace INTERFACEs

  ''' <summary>
  ''' Roi Do Object 1 with "ON" and "TurningON" relations.
  ''' </summary>
  ''' <remarks>The RoiListingComboBox is linked to the DoObject1.</remarks>
  Public Interface IRoiDoObj1
    Inherits IRoiListingComboBoxDisplay

    ''' <summary>
    ''' Object 1 is the first operand of a digital output, and IRoiDoObj2 links back to it.
    ''' </summary>
    ReadOnly Property IsOn() As Boolean
    ReadOnly Property IsTurningOn() As Boolean

  End Interface

End Namespace
