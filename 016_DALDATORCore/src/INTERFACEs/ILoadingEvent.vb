' Extends the load events with a _Loading event between begin and end.
Namespace INTERFACEs
Public Interface ILoadingEvent
    Inherits ILoadEvent

#Region "Events"
    Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _Loading(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _LoadEnd(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

End Interface
End Namespace
