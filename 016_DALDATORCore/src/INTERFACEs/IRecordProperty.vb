' Read-only recording state: a running flag, path, extension and the last record item as Object.
Namespace INTERFACEs
Public Interface IRecordProperty
    ReadOnly Property IsRunning() As Boolean
    ReadOnly Property Path() As String
    ReadOnly Property [Extension]() As String
    ReadOnly Property LastRecordItem() As Object
End Interface
End Namespace
