' IPARAM carrying a DEVICE enum value and a string Value.
Namespace Obsolete.INTERFACEs
    Public Interface IID
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IPARAM
        ReadOnly Property Device() As DALDATOR.Core.Enums.DEVICE
        ReadOnly Property Value() As String
    End Interface
End Namespace
