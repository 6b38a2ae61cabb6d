' Settings contract: the read-only values from IDeviceSettingsProperty, a setter for each, one
' call that sets all three, and CopySettings to take the values from another instance.
Namespace INTERFACEs
    Public Interface IDeviceSettings
        Inherits IDeviceSettingsProperty, IDisposable

        Sub SetSettingsImpl(value As IDeviceSettings)
        Sub SetSettings(vTerminal As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal, vAddress As String, vBaudrate As Integer)

        Sub CopySettings(value As IDeviceSettings)

        Sub SetTerminal(value As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal)
        Sub SetAddress(value As String)
        Sub SetBaudrate(value As Integer)
    End Interface
End Namespace
