' Recording operations: path and extension are set separately from Start, Stop, Save and Open.
Namespace INTERFACEs
Public Interface IRecordFunction
    Sub SetPath(ByVal vPath As String)
    Sub SetExtension(ByVal [extension] As String)
    Sub Start()
    Sub [Stop]()
    Sub Save()
    Sub Open()
End Interface
End Namespace
