' Starts the work with or without an argument, reports progress with an optional state object,
' sleeps, and cancels either synchronously or asynchronously.
Namespace INTERFACEs

    Public Interface IThreadExFunction

        Sub RunWorkerAsync()
        Sub RunWorkerAsync(ByVal vObject As Object)

        Sub Sleep(ByVal value As Integer)

        Sub ReportProgress(ByVal value As Integer)
        Sub ReportProgress(ByVal value As Integer, ByVal vObject As Object)

        Sub CancelSync()
        Sub CancelAsync()

    End Interface

End Namespace
