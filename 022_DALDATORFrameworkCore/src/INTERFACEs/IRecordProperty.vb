' Exposes read-only recording state: running flag, path, extension and last record item.
Namespace INTERFACEs
  Public Interface IRecordProperty

    ReadOnly Property IsRunning As Boolean
    ReadOnly Property Path As String
    ReadOnly Property [Extension] As String
    ReadOnly Property LastRecordItem As Object

  End Interface
End Namespace
