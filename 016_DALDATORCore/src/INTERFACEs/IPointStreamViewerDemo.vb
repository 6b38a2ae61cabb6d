' Extends the online viewer with demo loading from a file name or an OsiDemoData object, and
' exposes the demo generator and its data.
Imports System.Drawing
Namespace INTERFACEs
Public Interface IPointStreamViewerDemo
    Inherits IPointStreamViewerOnline

#Region "Functions"

#Region "Load Demo File"
    Sub LoadDemoFileAsync(ByVal fullFilename As String)
    Sub LoadDemoFileAsync(ByVal demoData As Classes.OsiDemoData)
    Sub Open(ByVal demoData As Classes.OsiDemoData)
#End Region

#End Region

#Region "Properties"

    ReadOnly Property DemoGenerator() As INTERFACEs.IPointStreamDemo
    ReadOnly Property DemoData() As Classes.OsiDemoData

#End Region
End Interface
End Namespace
