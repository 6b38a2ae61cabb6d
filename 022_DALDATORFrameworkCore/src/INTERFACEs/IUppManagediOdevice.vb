' I/O device with settable RS485 and RS232 wait times, a read-only address, a reference-terminal
' flag, and a Terminal taken from the Obsolete interfaces.
Namespace INTERFACEs

    Public Interface IUppManagediOdevice : Inherits IIOdevice

        Property RS485WaitTime() As Integer
        Property RS232WaitTime() As Integer
        ReadOnly Property Address() As String
        ReadOnly Property IsReferenceTerminal() As Boolean
        ReadOnly Property Terminal() As Obsolete.INTERFACEs.ITerminal

    End Interface

End Namespace
