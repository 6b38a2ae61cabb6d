' Extends the online viewer with demo playback. Demo data is loaded asynchronously from a file
' path or an OsiDemoData object, or opened directly, and the IPointStreamDemo generator is
' exposed.
Namespace INTERFACEs

    Public Interface IPointStreamViewerDemo
        Inherits IPointStreamViewerOnline

        Sub LoadDemoFileAsync(ByVal fullFilename As String)
        Sub LoadDemoFileAsync(ByVal demoData As Classes.OsiDemoData)
        Sub Open(ByVal demoData As Classes.OsiDemoData)

        ReadOnly Property DemoGenerator() As IPointStreamDemo
        ReadOnly Property DemoData() As Classes.OsiDemoData

    End Interface

End Namespace
