' Begin, progress and end of a recording each have an event and an On Sub taking RecordEventArgs,
' plus a delegate of the same shape. This is the same event, raiser and delegate triad as in
' IProcessEx.
Namespace INTERFACEs
Public Interface IRecordEvent
    Event _ERecordBegin(ByVal sender As Object, ByVal e As EventArgs.RecordEventArgs)
    Sub OnRecordBegin(ByVal e As EventArgs.RecordEventArgs)
    Event _ERecordProgress(ByVal sender As Object, ByVal e As EventArgs.RecordEventArgs)
    Sub OnRecordProgress(ByVal e As EventArgs.RecordEventArgs)
    Event _ERecordEnd(ByVal sender As Object, ByVal e As EventArgs.RecordEventArgs)
    Sub OnRecordEnd(ByVal e As EventArgs.RecordEventArgs)

    Delegate Sub OnRecordBeginDelegate(ByVal e As EventArgs.RecordEventArgs)
    Delegate Sub OnRecordEndDelegate(ByVal e As EventArgs.RecordEventArgs)
    Delegate Sub OnRecordProgressDelegate(ByVal e As EventArgs.RecordEventArgs)

End Interface
End Namespace
