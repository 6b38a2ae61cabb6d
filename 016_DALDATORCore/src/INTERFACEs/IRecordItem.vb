' Disposable record entry that combines item events, properties and functions, with an inner
' implementation and a disposed flag.
Namespace INTERFACEs
Public Interface IRecordItem
    Inherits IRecordItemEvent
    Inherits IRecordItemProperty
    Inherits IRecordItemFunction
    Inherits IDisposable

    Sub SetRecordItemImpl(ByVal vRecordItemImpl As IRecordItem)
    ReadOnly Property RecordItemImpl() As IRecordItem
    ReadOnly Property IsDisposed() As Boolean
End Interface
End Namespace
