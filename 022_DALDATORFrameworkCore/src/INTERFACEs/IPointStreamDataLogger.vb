' Combines the stream reader and writer contracts in one disposable logger. The read side and the
' write side each have their own open flag and sample count, plus a combined IsOpen.
Namespace INTERFACEs

    Public Interface IPointStreamDataLogger
        Inherits INTERFACEs.IPointStreamReader
        Inherits INTERFACEs.IPointStreamWriter
        Inherits IDisposableEx

        ReadOnly Property IsReaderOpen() As Boolean
        ReadOnly Property IsWriterOpen() As Boolean
        ReadOnly Property IsOpen() As Boolean
        ReadOnly Property ReaderSampleCount() As Integer
        ReadOnly Property WriterSampleCount() As Integer

    End Interface

End Namespace
