' Declares three record notifications, begin, progress and end, each as a delegate type, an event
' and a matching On method taking RecordEventArgs.
Namespace INTERFACEs

  Public Interface IRecordEvent

    Delegate Sub OnRecordBeginDelegate(ByVal e As EventArgs.RecordEventArgs)
    ''' <summary>
    ''' The event signature adds a sender that neither the delegate nor the On method receives.
    ''' </summary>
    Event _ERecordBegin(sender As Object, e As EventArgs.RecordEventArgs)
    Sub OnRecordBegin(ByVal e As EventArgs.RecordEventArgs)


    Delegate Sub OnRecordProgressDelegate(ByVal e As EventArgs.RecordEventArgs)
    Event _ERecordProgress(sender As Object, e As EventArgs.RecordEventArgs)
    Sub OnRecordProgress(ByVal e As EventArgs.RecordEventArgs)

    Delegate Sub OnRecordEndDelegate(ByVal e As EventArgs.RecordEventArgs)
    Event _ERecordEnd(sender As Object, e As EventArgs.RecordEventArgs)
    Sub OnRecordEnd(ByVal e As EventArgs.RecordEventArgs)

  End Interface

End Namespace
