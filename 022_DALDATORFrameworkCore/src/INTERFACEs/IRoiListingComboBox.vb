' ROI element shown as a combo box: it lists objects, reports the selection and whether an ROI is
' selected, and raises a change event.
Namespace INTERFACEs

  Public Interface IRoiListingComboBox
    Inherits IRoiElement

    '--------  Combo Box events ------
    Delegate Sub _ESelectedObjectChangedEventHandler(sender As Object, e As System.EventArgs)
    Event _ESelectedObjectChanged As _ESelectedObjectChangedEventHandler

    ReadOnly Property Objects As Object()
    ReadOnly Property RoiSelected As Boolean
    ReadOnly Property SelectedObject As Object

  End Interface

End Namespace
