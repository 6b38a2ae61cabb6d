Public Class i19Reader
  Inherits i12Reader

#Region "    CTOR"

  Sub New()

  End Sub

  ''' <summary>
  ''' Opens the file right away; with the parameterless constructor the caller opens it later.
  ''' </summary>
  Sub New(fullFilename As String)
    Open(fullFilename)
  End Sub

#End Region

#Region "    METHODS"

  ''' <summary>
  ''' deviceNr is ignored, so every device gets the same result.
  ''' </summary>
  Protected Overrides Function GetStateUnique(deviceNr As Integer) As Boolean
    'For i19 files, Unique should never be set by default

    Return False
  End Function

#End Region


#Region "    PROPERTIES"

  Protected Overrides ReadOnly Property FileExtention() As String
    Get
      Return ".i19"
    End Get
  End Property

#End Region

End Class
