Namespace Global.DALDATOR.Core.INTERFACEs

    ''' <summary>
    ''' A trend control that saves the samples it holds in memory to a file.
    ''' </summary>
    Public Interface IFotGraphControl
        Function SaveRamToFile(ByVal fullFilename As String) As Boolean
        Sub SaveRamToFileAsync(ByVal fullFilename As String)
    End Interface

End Namespace
