' Combines the record protocol function, property and event contracts with IRecord and disposal,
' plus a settable inner implementation.
Namespace INTERFACEs
  Public Interface IRecordProtocol
    Inherits IRecordProtocolFunction
    Inherits IRecordProtocolProperty
    Inherits IRecordProtocolEvent
    Inherits IRecord
    Inherits IDisposable

    Sub SetRecordProtocolImpl(vRecordProtocolImpl As IRecord)
    ReadOnly Property RecordProtocolImpl As IRecordProtocol

  End Interface
End Namespace
