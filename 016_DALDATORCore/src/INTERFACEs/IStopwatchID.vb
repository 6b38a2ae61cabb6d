Namespace INTERFACEs
<ComponentModel.TypeConverter(GetType(ComponentModel.ExpandableObjectConverter))> _
Public Interface IStopwatchID
    Inherits IStopwatchEx


    ''' <summary>
    ''' vIsBusyRef is passed ByRef, so the implementation can write a value back into the caller's
    ''' variable; the Stop that takes it clears it again.
    ''' </summary>
    Overloads Sub Start(ByVal vID As String, ByRef vIsBusyRef As Boolean)
    Overloads Sub Start(ByVal vID As String)
    Sub Reset(ByVal vID As String)

    Function ForceStop() As Long
    Overloads Function [Stop](ByVal vID As String) As Long
    Overloads Function [Stop](ByVal vID As String, ByRef vIsBusyRef As Boolean) As Long


    ReadOnly Property LockID() As String

End Interface
End Namespace
