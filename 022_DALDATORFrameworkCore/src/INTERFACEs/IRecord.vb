' Declares a record that joins function, property and event contracts with an IList of Object and
' IDisposable. It holds another IRecord set through SetRecordImpl.
Namespace INTERFACEs
    Public Interface IRecord

        Inherits IRecordFunction
        Inherits IRecordProperty
        Inherits IRecordEvent
        Inherits IList(Of Object)
        Inherits IDisposable

        Sub SetRecordImpl(ByVal vRecordImpl As IRecord)
        ReadOnly Property RecordImpl() As IRecord


    End Interface
End Namespace
