' Device contract that joins properties, events, settings, parameters, disposal and error
' reporting with Open, Close and state flags; Terminal and IsDisposed are redeclared over the
' inherited members.
Namespace INTERFACEs
    Public Interface IDevice
        Inherits IDeviceProperties, IDeviceEvents, IDeviceSettings, IDeviceParameters, IDisposable, IError
        Overloads Sub Open()
        Overloads Sub Close()

        ReadOnly Property IsOpend() As Boolean
        ReadOnly Property IsLoading() As Boolean

        ReadOnly Property CurProtocol() As DALDATOR.Core.Obsolete.INTERFACEs.IProtocol
        ReadOnly Property Terminal() As DALDATOR.Core.Obsolete.INTERFACEs.ITerminal
        Overloads ReadOnly Property IsDisposed() As Boolean
    End Interface
End Namespace
