Namespace MySettings
  ''' <summary>
  ''' Settings of the API layer: which discoveries run (the native driver's devices, the plug-ins'
  ''' devices) and the folder of the .pyr/.sen backups.
  ''' </summary>
  Public Module DllApiSettings

    Public Property DiscoverDaldatorEnabled As Boolean = True
    Public Property Discover3partEnabled As Boolean = True
    Public Property FolderPyr As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DALDATOR", "pyr")

  End Module
End Namespace
