' Holds the communication settings of an obsolete device: terminal, address and baud rate. They
' are read through IDeviceSettingsProperty and written one at a time, together through
' SetSettings, or from another IDeviceSettings through CopySettings.
Namespace Obsolete.INTERFACEs
    Public Interface IDeviceSettings
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IDeviceSettingsProperty
        Inherits IDisposable

        Sub SetSettingsImpl(ByVal value As DALDATOR.Core.Obsolete.INTERFACEs.IDeviceSettings)
        ''' <summary>
        ''' The argument order is terminal, then address, then baud rate.
        ''' </summary>
        Sub SetSettings(ByVal vTerminal As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal, ByVal vAddress As String, ByVal vBaudrate As Integer)

        Sub CopySettings(ByVal value As DALDATOR.Core.Obsolete.INTERFACEs.IDeviceSettings)
        Sub SetTerminal(ByVal value As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal)
        Sub SetAddress(ByVal value As String)
        Sub SetBaudrate(ByVal value As Integer)
    End Interface

    Public Interface IDeviceSettingsProperty
        ReadOnly Property Address() As String
        ReadOnly Property Baudrate() As Integer
        ReadOnly Property Terminal() As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal
    End Interface
End Namespace
