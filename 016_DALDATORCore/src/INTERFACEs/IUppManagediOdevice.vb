' I/O device with adjustable RS485 and RS232 wait times, an address string, a reference-terminal
' flag and its ITerminal.
Imports DALDATOR.Core.Enums

Namespace INTERFACEs
    Public Interface IUppManagediOdevice
        Inherits IIOdevice

        Property RS485WaitTime() As Integer
        Property RS232WaitTime() As Integer
        ReadOnly Property Address() As String
        ReadOnly Property IsReferenceTerminal() As Boolean
        ReadOnly Property Terminal() As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal
    End Interface
End Namespace
