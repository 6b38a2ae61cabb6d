' Pairs a setter with a read-only getter for a tool's IFileManager reference.
Namespace INTERFACEs

    Public Interface IToolFileManager

        Sub SetFileManager(ByVal value As IFileManager)
        ReadOnly Property FileManager() As IFileManager

    End Interface

End Namespace
