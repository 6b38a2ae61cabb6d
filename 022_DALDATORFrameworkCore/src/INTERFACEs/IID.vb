' Declares an identifier parameter exposing a DEVICE enum value and a string value.
Imports DALDATOR.Framework.Core.Enums

Namespace INTERFACEs
Public Interface IID
    Inherits IPARAM

#Region "Properties"
    ReadOnly Property [Device] As DALDATOR.Framework.Core.Enums.DEVICE
    ReadOnly Property Value As String
#End Region

End Interface
End Namespace
