' Adds to IFileManager an OpenDemoFile pair, with and without a demo file name.
Namespace INTERFACEs
Public Interface IPointStreamViewerFileManager
    Inherits IFileManager

#Region "Functions"

#Region "Load Demo File"
    Overloads Sub OpenDemoFile()
    Overloads Sub OpenDemoFile(ByVal demoFullFilename As String)
#End Region

#End Region

End Interface
End Namespace
