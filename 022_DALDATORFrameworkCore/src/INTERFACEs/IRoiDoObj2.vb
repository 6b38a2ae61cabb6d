' Second digital-output operand: links to an IRoiDoObj1 and carries threshold, hysteresis and
' Fahrenheit settings.
Namespace INTERFACEs


  Public Interface IRoiDoObj2
    Inherits IRoiListingComboBoxDisplay

    Property RoiDoObj1 As IRoiDoObj1

    Property Threshold As Integer
    Property Hysteresis As Integer
    Property Fahrenheit As Boolean
    ReadOnly Property ThresholdSelected As Boolean

  End Interface

End Namespace
