' Adds a _Loading event and redeclares _LoadBegin and _LoadEnd, which ILoadEvent already declares.
Namespace INTERFACEs
Public Interface ILoadingEvent
    Inherits ILoadEvent

#Region "Events"

    Event _LoadBegin(sender As Object, e As System.EventArgs)
    Event _Loading(sender As Object, e As System.EventArgs)
    Event _LoadEnd(sender As Object, e As System.EventArgs)

#End Region

End Interface
End Namespace
