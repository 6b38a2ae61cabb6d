Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' Marks a viewer whose data is read from and saved to a file (the file menu's Save needs it).
    ''' </summary>
    Public Interface IIOFile
    End Interface

End Namespace
