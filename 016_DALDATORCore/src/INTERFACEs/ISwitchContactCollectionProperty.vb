' Declares read-only access to switch contacts, either as an array or by index.
Namespace INTERFACEs

    Public Interface ISwitchContactCollectionProperty
        ReadOnly Property Items() As ISwitchContact()
        Default ReadOnly Property Item(ByVal vIndex As Integer) As ISwitchContact
    End Interface

End Namespace
