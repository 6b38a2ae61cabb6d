' Declares change notifications for a LUT set: load begin and end, selected LUT, unit, emissivity
' and the two auto-enable flags. All of them carry plain System.EventArgs, and error events are
' inherited.
Namespace INTERFACEs
Public Interface ILUTsTEvents
    Inherits IErrorEvents

#Region "Events"

    Event _LutsLoadBegin(sender As Object, e As System.EventArgs)
    Event _LutsLoadEnd(sender As Object, e As System.EventArgs)
    Event _SelectedLutChanged(sender As Object, e As System.EventArgs)
    Event _UnitChanged(sender As Object, e As System.EventArgs)
    Event _EmissivityChanged(sender As Object, e As System.EventArgs)
    Event _EmissivityAutoFindEnabledChanged(sender As Object, e As System.EventArgs)
    Event _AutoRangeEnabledChanged(sender As Object, e As System.EventArgs)

#End Region

End Interface
End Namespace
