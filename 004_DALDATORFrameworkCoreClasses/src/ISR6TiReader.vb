' Reuses all behaviour of RoiDReader and overrides only two properties: the file extension, taken
' from ConstFileExtention, and the description "ISR6 Ti Analyser".
Imports DALDATOR.Framework.Core.Helper
Imports DALDATOR.Framework.Core.INTERFACEs
Imports DALDATOR.Framework.Core.Structures
Imports DALDATOR.Framework.Core.Enums


Public Class ISR6TiReader
    Inherits RoiDReader


    Protected Overrides ReadOnly Property FileExtention As String
        Get
            Return ConstFileExtention
        End Get
    End Property
    Protected Overrides ReadOnly Property FileExtentionDescription As String
        Get
            Return "ISR6 Ti Analyser"
        End Get
    End Property

End Class
