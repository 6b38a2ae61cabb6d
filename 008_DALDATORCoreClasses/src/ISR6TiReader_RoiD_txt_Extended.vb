''' <summary>
''' Keeps the inherited ISR6 Ti Analyser parsing and description, but reports the compound extension
''' .RoiD.txt instead.
''' </summary>
Public Class ISR6TiReader_RoiD_txt_Extended
  Inherits ISR6TiReader

  Private Const ConstFileExtention As String = ".RoiD.txt"


#Region " PROPS "

  Protected Overrides ReadOnly Property FileExtention As String
    Get
      Return ConstFileExtention
    End Get
  End Property

#End Region

End Class
