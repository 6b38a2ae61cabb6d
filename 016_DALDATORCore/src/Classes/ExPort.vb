' Exception types for port handling. Each parameterless constructor chains to the message
' constructor with a fixed default text. Three derive from Exception;
' ExPortWriteNotCompletedException derives from InvalidOperationException, so handlers that catch
' that base type also catch it.
Namespace Classes

<DebuggerNonUserCode>
Public Class ExPortClosedException : Inherits Exception
  Public Sub New()
    Me.New("Port is closed")
  End Sub
  Public Sub New(message As String)
    MyBase.New(message)
  End Sub
End Class


<DebuggerNonUserCode>
Public Class ExPortOpenedException : Inherits Exception
  Public Sub New()
    Me.New("Port is opened")
  End Sub
  Public Sub New(message As String)
    MyBase.New(message)
  End Sub
End Class

<DebuggerNonUserCode>
Public Class ExPortWriteNotCompletedException : Inherits InvalidOperationException
  Public Sub New()
    Me.New("PORT writing/Reading busy oder Terminal writing not completed")
  End Sub

  Public Sub New(message As String)
    MyBase.New(message)
  End Sub
End Class

<DebuggerNonUserCode>
Public Class ExPortTemplateNotFoundException : Inherits Exception
  Public Sub New()
    Me.New("No suitable port template was found for the given settings")
  End Sub

  Public Sub New(message As String)
    MyBase.New(message)
  End Sub
End Class

End Namespace
