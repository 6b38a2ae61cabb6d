' Read-only address, baud rate and terminal, implemented by the settings classes and the device
' event data.
Namespace INTERFACEs
    Public Interface IDeviceSettingsProperty

        ReadOnly Property Address() As String
        ReadOnly Property Baudrate() As Integer
        ReadOnly Property Terminal() As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal
    End Interface
End Namespace
