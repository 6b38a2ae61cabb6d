' Inherits every ScrollbarEx shared helper unchanged, adding no members.
Namespace Classes
<DebuggerNonUserCode()>
Public Class VScrollbarEx
    Inherits ScrollbarEx

End Class
End Namespace
