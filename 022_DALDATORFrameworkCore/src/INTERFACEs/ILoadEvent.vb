' Declares a load-begin and a load-end event, both carrying plain System.EventArgs.
Namespace INTERFACEs
Public Interface ILoadEvent

#Region "Events"
    Event _LoadBegin(sender As Object, e As System.EventArgs)
    Event _LoadEnd(sender As Object, e As System.EventArgs)

#End Region

End Interface
End Namespace
