' Run and synchronous-cancel entry points at collection level, both taking no arguments.
Namespace INTERFACEs

    Public Interface IThreadExCollectionFunction

        Sub RunWorkerAsync()
        Sub CancelSync()

    End Interface

End Namespace
