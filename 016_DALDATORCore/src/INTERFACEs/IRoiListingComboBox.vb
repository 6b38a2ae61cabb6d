' Contract for an ROI element that lists objects, exposes the chosen one, and announces when that
' choice changes.
Namespace INTERFACEs
Public Interface IRoiListingComboBox
    Inherits IRoiElement

#Region "Function"

#End Region

#Region "Events"

    ''' <summary>
    ''' Selection changes are announced through this event.
    ''' </summary>
    Event _ESelectedObjectChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "Properties"

    ''' <summary>
    ''' The untyped Object array means callers must cast each entry themselves.
    ''' </summary>
    ReadOnly Property Objects() As Object()
    ReadOnly Property RoiSelected() As Boolean
    ReadOnly Property SelectedObject() As Object

#End Region

End Interface
End Namespace
