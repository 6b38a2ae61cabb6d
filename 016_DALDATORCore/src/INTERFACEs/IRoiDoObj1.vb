' Display object with read-only IsOn and IsTurningOn flags.
Namespace INTERFACEs
Public Interface IRoiDoObj1
    Inherits IRoiListingComboBoxDisplay

    ReadOnly Property IsOn() As Boolean
    ReadOnly Property IsTurningOn() As Boolean

End Interface
End Namespace
