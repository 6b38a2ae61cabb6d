' Provides a begin/end event pair around a load.
Namespace INTERFACEs
Public Interface ILoadEvent


#Region "Events"
    Event _LoadBegin(ByVal sender As Object, ByVal e As System.EventArgs)
    Event _LoadEnd(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

End Interface
End Namespace
