' Hex-range UPP data for the "me" command; parsing comes from uppData_HexRange.
Namespace UPP
Public Class meData
    Inherits uppData_HexRange
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "me"
        End Get
    End Property
End Class
End Namespace
