' Hex-range UPP data for the "m1" command; parsing comes from uppData_HexRange.
Namespace UPP
Public Class m1Data
    Inherits uppData_HexRange
    Public Overrides ReadOnly Property CMD As String
        Get
            Return "m1"
        End Get
    End Property
End Class
End Namespace
