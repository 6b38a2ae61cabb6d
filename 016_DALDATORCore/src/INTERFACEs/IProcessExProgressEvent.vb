' Progress counterpart of IProcessEx: an event, its raising Sub and a delegate of the same shape.
Namespace INTERFACEs
Public Interface IProcessExProgressEvent
    Event _EProgress(ByVal sStoper As Object, ByVal e As System.EventArgs)
    Sub OnProgress(ByVal e As System.EventArgs)

    Delegate Sub OnProgressDelegate(ByVal e As System.EventArgs)

End Interface
End Namespace
