' Declares LUT-set events for loading, the selected LUT, unit, emissivity and the auto-find and
' auto-range switches. Error events are inherited.
Namespace INTERFACEs
Public Interface ILUTsTEvents
    Inherits IErrorEvents
#Region "Events"

    ''' <summary>
    ''' Loading is bracketed by begin and end events.
    ''' </summary>
    Event _LutsLoadBegin(ByVal sender As Object, e As System.EventArgs)
    Event _LutsLoadEnd(ByVal sender As Object, e As System.EventArgs)
    Event _SelectedLutChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _UnitChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _EmissivityChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Separate events fire for the two enable switches, independently of _EmissivityChanged.
    ''' </summary>
    Event _EmissivityAutoFindEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _AutoRangeEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region


End Interface
End Namespace
