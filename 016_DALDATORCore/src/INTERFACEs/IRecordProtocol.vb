' Extends IRecord with protocol function, property and event contracts. SetRecordProtocolImpl
' takes an IRecord, while RecordProtocolImpl returns an IRecordProtocol.
Namespace INTERFACEs
Public Interface IRecordProtocol
    Inherits INTERFACEs.IRecordProtocolFunction
    Inherits INTERFACEs.IRecordProtocolProperty
    Inherits INTERFACEs.IRecordProtocolEvent
    Inherits INTERFACEs.IRecord
    Inherits IDisposable
#Region "IRecordProtocol"
    Sub SetRecordProtocolImpl(ByVal vRecordProtocolImpl As IRecord)
    ReadOnly Property RecordProtocolImpl() As IRecordProtocol

#End Region
End Interface
End Namespace
