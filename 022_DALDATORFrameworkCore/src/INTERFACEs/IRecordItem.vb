' Bundles the record item function, property and event contracts with disposal, plus a settable
' inner IRecordItem implementation.
Namespace INTERFACEs

  Public Interface IRecordItem
    Inherits IRecordItemFunction
    Inherits IRecordItemProperty
    Inherits IRecordItemEvent
    Inherits IDisposable

    Sub SetRecordItemImpl(vRecordItemImpl As IRecordItem)
    ReadOnly Property RecordItemImpl As IRecordItem
    ReadOnly Property IsDisposed As Boolean
  End Interface

End Namespace
