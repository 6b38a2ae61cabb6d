' Adds two ways to open a demo file to the file manager contract: with a given path or without
' one.
Namespace INTERFACEs

    Public Interface IPointStreamViewerFileManager
        Inherits INTERFACEs.IFileManager

        Sub OpenDemoFile()
        Sub OpenDemoFile(ByVal demoFullFilename As String)
    End Interface

End Namespace
