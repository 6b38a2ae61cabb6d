' Declares a disposed notification as an event, a matching sender-less delegate and an OnDisposed
' method, all taking System.EventArgs.
Option Explicit On
Option Infer On

Namespace INTERFACEs
Public Interface IDisposableExEvent
    Event _EDisposed(sender As Object, e As System.EventArgs)                  'GUI
    Delegate Sub OnDisposedDelegate(ByVal e As System.EventArgs)
    Sub OnDisposed(ByVal e As System.EventArgs)                                'GUI
End Interface
End Namespace
