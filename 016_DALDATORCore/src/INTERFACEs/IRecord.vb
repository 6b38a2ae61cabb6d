' Disposable list of Object that combines record events, properties and functions, with an inner
' IRecord set through SetRecordImpl.
Namespace INTERFACEs
Public Interface IRecord
    Inherits IDisposable
    Inherits INTERFACEs.IRecordEvent
    Inherits INTERFACEs.IRecordProperty
    Inherits INTERFACEs.IRecordFunction
    Inherits IList(Of Object)

    Sub SetRecordImpl(ByVal vRecordImpl As IRecord)
    ReadOnly Property RecordImpl() As IRecord
End Interface
End Namespace
