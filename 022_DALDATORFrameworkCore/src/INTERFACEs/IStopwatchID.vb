Imports System.ComponentModel

Namespace INTERFACEs

  <TypeConverter(GetType(ExpandableObjectConverter))>
  Public Interface IStopwatchID
    Inherits IStopwatchEx

    ''' <summary>
    ''' Because the flag is ByRef, the implementation can write back to the caller's variable; the
    ''' Stop that takes it clears it again.
    ''' </summary>
    Overloads Sub Start(vID As String, ByRef vIsBusyRef As Boolean)
    Overloads Sub Start(vID As String)
    Overloads Sub Reset(vID As String)
    Function ForceStop() As Long
    Overloads Function [Stop](vID As String) As Long
    Overloads Function [Stop](vID As String, ByRef vIsBusyRef As Boolean) As Long

    ReadOnly Property LockID() As String
  End Interface

End Namespace
