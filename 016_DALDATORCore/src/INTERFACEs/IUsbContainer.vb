' Marks a USB device container. It adds no members to IIOcontainer.
Namespace INTERFACEs
Public Interface IUsbContainer
    Inherits IIOcontainer

End Interface
End Namespace
