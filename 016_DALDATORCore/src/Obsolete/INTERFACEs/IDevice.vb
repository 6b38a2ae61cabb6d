' Combines the obsolete device contracts for properties, events, settings, parameters, error
' reporting and IDisposable into one device that opens, closes and exposes its current protocol
' and terminal.
Namespace Obsolete.INTERFACEs
    Public Interface IDevice
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IDeviceProperties
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IDeviceEvents
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IDeviceSettings
        Inherits DALDATOR.Core.Obsolete.INTERFACEs.IDeviceParameters
        Inherits IDisposable
        Inherits DALDATOR.Core.INTERFACEs.IError

        Sub Open()
        Sub Close()
        ReadOnly Property IsOpend() As Boolean
        ReadOnly Property IsLoading() As Boolean

        ReadOnly Property CurProtocol() As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol
        ''' <summary>
        ''' A Terminal property also arrives through IDeviceSettings via IDeviceSettingsProperty.
        ''' </summary>
        ReadOnly Property Terminal() As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal
        ReadOnly Property IsDisposed() As Boolean

    End Interface
End Namespace
