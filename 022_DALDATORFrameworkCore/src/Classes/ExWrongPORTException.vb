' Exception implementing IException for port errors; without arguments it uses the message "Wrong
' PORT".
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()>
Public Class ExWrongPORTException
  Inherits Exception
  Implements IException

  Public Sub New()
    MyBase.New("Wrong PORT")
  End Sub

  Public Sub New(vMessage As String)
    MyBase.New(vMessage)
  End Sub

End Class
End Namespace
