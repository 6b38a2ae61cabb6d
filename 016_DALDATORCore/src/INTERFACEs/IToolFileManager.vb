' Lets a tool receive and expose an IFileManager.
Namespace INTERFACEs

    Public Interface IToolFileManager
        Sub SetFileManager(ByVal value As IFileManager)
        ReadOnly Property FileManager() As IFileManager
    End Interface
End Namespace
