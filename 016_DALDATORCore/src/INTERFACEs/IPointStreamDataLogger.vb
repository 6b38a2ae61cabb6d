' Combines stream reading and writing with separate open flags and sample counts for the reader
' and writer sides, plus IDisposableEx.
Namespace INTERFACEs
Public Interface IPointStreamDataLogger
    Inherits IPointStreamReader, IPointStreamWriter, IDisposableEx

    ReadOnly Property IsReaderOpen() As Boolean
    ReadOnly Property IsWriterOpen() As Boolean
    ReadOnly Property IsOpen() As Boolean
    ReadOnly Property WriterSampleCount() As Integer
    ReadOnly Property ReaderSampleCount() As Integer

End Interface
End Namespace
