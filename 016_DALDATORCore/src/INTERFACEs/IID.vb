' An IPARAM that also exposes its Device value and a string Value.
Imports DALDATOR.Core.INTERFACEs
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
    Public Interface IID
        Inherits IPARAM

        ReadOnly Property Device() As DEVICE

		ReadOnly Property Value() As String

	End Interface
End Namespace
