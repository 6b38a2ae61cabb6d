' Tab page backup: back up current or given data, check support and availability, restore, and
' clear with a Boolean result.
Imports System.Windows.Forms
Imports DALDATOR.Framework.Core.Classes

Namespace INTERFACEs
  Public Interface ITabpageBackup

    'Backup Options
    Sub Backup()
    Sub Backup(tabPageData As ITabpageData)
    ReadOnly Property BackupAvailable As Boolean
    ReadOnly Property BackupSupported As Boolean
    Sub Restore()
    Function ClearBackup() As Boolean
  End Interface

End Namespace
