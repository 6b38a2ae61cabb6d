''' <summary>
''' Reuses RoiDReader's tab-separated parsing unchanged, reporting only a .txt extension and the
''' ISR6 Ti Analyser description.
''' </summary>
Public Class ISR6TiReader
  Inherits RoiDReader


#Region " PROPS "

  Protected Overrides ReadOnly Property FileExtention As String
    Get
      Return ".txt"
    End Get
  End Property

  Protected Overrides ReadOnly Property FileExtentionDescription As String
    Get
      Return "ISR6 Ti Analyser"
    End Get
  End Property

#End Region

End Class
