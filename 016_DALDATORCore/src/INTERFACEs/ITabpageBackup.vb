' Declares backup of the current tab page or of a given ITabpageData, plus restore and clearing.
Namespace INTERFACEs
Public Interface ITabpageBackup

    Sub Backup()
    Sub Backup(ByVal tabPageData As INTERFACEs.ITabpageData)
    ReadOnly Property BackupAvailable() As Boolean
    ReadOnly Property BackupSupported() As Boolean
    Sub Restore()
    Function ClearBackup() As Boolean

End Interface
End Namespace
