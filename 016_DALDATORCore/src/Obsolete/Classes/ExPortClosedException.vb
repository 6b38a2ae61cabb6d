' Exception for a closed port, carrying either a fixed default message or one supplied by the
' caller.
Namespace Obsolete.Classes
''' <exclude/>
<DebuggerNonUserCode>
Public Class ExPortClosedException
    Inherits Exception

    ''' <exclude />
    Sub New()
        MyBase.New("Port is closed.")
    End Sub

    ''' <exclude />
    Sub New(ByVal vMessage As String)
        MyBase.New(vMessage)
    End Sub
End Class
End Namespace
