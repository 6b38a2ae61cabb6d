' Raises an event object passed ByRef; one overload also takes a SendOrPostCallback.
Namespace INTERFACEs
Public Interface IRAISEVENT
    Sub RaisEvent(ByRef e As Object)
    Sub RaisEvent(ByVal vDelegate As System.Threading.SendOrPostCallback, ByRef e As Object)

End Interface
End Namespace
