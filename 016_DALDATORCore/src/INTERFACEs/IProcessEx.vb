' Declares start and stop for a process. Each has an event, a raising Sub and a matching delegate,
' and IsRunning reports the state. The TypeConverter makes the object expandable in property
' grids.
Namespace INTERFACEs
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Interface IProcessEx
    Sub Start()
    Sub [Stop]()
    ReadOnly Property IsRunning() As Boolean

    Event _EStart(ByVal sStoper As Object, ByVal e As System.EventArgs)
    Sub OnStart(ByVal e As System.EventArgs)
    Event _EStop(ByVal sStoper As Object, ByVal e As System.EventArgs)
    Sub OnStop(ByVal e As System.EventArgs)

    Delegate Sub OnStartDelegate(ByVal e As System.EventArgs)
    Delegate Sub OnStopDelegate(ByVal e As System.EventArgs)

End Interface
End Namespace
