' Pairs a file's full path with its tab page settings in one object.
Imports DALDATOR.Core.INTERFACEs
<DebuggerNonUserCode()> _
Public Class LoadFileData
    Friend FullFilename As String
    Friend TabpageSettings As OsiTabpageSettings

    ''' <summary>
    ''' Stores both arguments as given; neither is checked for Nothing.
    ''' </summary>
    Friend Sub New(ByVal fullFilename As String, ByVal tabpageSettings As OsiTabpageSettings)
        Me.FullFilename = fullFilename
        Me.TabpageSettings = tabpageSettings
    End Sub
End Class
