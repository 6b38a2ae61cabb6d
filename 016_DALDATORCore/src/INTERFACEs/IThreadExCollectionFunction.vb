' Start and synchronous-cancel calls for a thread collection.
Namespace INTERFACEs

    Public Interface IThreadExCollectionFunction

        Sub RunWorkerAsync()

        Sub CancelSync()
    End Interface
End Namespace
