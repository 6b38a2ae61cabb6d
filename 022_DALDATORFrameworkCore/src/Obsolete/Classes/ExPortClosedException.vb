Namespace Obsolete.Classes

''' <summary>
''' Exception when port is closed
''' </summary>
<DebuggerNonUserCode()> _
Public Class ExPortClosedException
    Inherits Exception
    ''' <summary>
    ''' Exception when port is closed
    ''' </summary>
    Public Sub New()
        ' Default message when no text is given.
        MyBase.New("Port is closed.")
    End Sub
    ''' <summary>
    ''' Exception when port is closed
    ''' </summary>
    Public Sub New(ByVal vMessage As String)
        ' Caller supplies the whole message.
        MyBase.New(vMessage)
    End Sub

End Class
End Namespace
