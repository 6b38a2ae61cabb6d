Namespace INTERFACEs

    ''' <summary>
    ''' Tab page of a viewer: its data and its backup.
    ''' </summary>
    Public Interface ITabpage
        Inherits ITabpageData, ITabpageBackup
    End Interface

End Namespace
