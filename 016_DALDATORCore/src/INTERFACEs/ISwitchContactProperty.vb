' Declares the read-only name, Double threshold and color of a contact.
Namespace INTERFACEs
Public Interface ISwitchContactProperty

    ReadOnly Property Name() As String
    ReadOnly Property Threshold() As Double
    ReadOnly Property Color() As Color

End Interface
End Namespace
