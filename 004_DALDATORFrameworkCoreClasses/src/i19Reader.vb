' An i12Reader for the ".i19" extension that reports every device as not unique. The filename
' constructor opens the file right away through Open.
Imports DALDATOR.Framework.Core.Structures

Public Class i19Reader
    Inherits i12Reader

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(fullFilename As String)
        Open(fullFilename)
    End Sub

    Protected Overrides Function GetStateUnique(deviceNr As Integer) As Boolean
        Return False
    End Function

    Protected Overrides ReadOnly Property FileExtention As String
        Get
            Return ".i19"
        End Get
    End Property

End Class
