' Declares two RaisEvent overloads taking the event data ByRef, one of them also taking a
' SendOrPostCallback.
Imports System.Threading
Namespace INTERFACEs

    Public Interface IRAISEVENT
        Sub RaisEvent(ByRef e As Object)
        Sub RaisEvent(ByVal vDelegate As SendOrPostCallback, ByRef e As Object)
    End Interface

End Namespace
