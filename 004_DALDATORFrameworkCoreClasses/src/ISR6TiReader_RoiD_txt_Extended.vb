''' <summary>
''' Inherits ISR6TiReader unchanged except for overriding FileExtention with ConstFileExtention
''' again.
''' </summary>
Public Class ISR6TiReader_RoiD_txt_Extended
    Inherits ISR6TiReader

    Protected Overrides ReadOnly Property FileExtention As String
        Get
            Return ConstFileExtention
        End Get
    End Property

End Class
