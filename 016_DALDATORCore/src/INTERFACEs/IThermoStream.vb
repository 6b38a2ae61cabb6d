' Disposable base shared by reader and recorder; it exposes the stream header and the active
' frame.
Namespace INTERFACEs

    Public Interface IThermoStream
        Inherits IDisposableEx

        ReadOnly Property ThermoHeader() As IThermoStreamHeader

        ReadOnly Property ActiveThermoFrame() As IThermoStreamFrame
    End Interface


End Namespace
