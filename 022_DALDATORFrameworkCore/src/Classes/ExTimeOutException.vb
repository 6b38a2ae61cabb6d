' Timeout exception derived from TimeoutException that also implements IException; each
' constructor passes its arguments straight to the base.
Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
<System.Diagnostics.DebuggerNonUserCode()>
Public Class ExTimeOutException
  Inherits TimeoutException
  Implements IException

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(vMessage As String)
    MyBase.New(vMessage)
  End Sub

  Public Sub New(vMessage As String, vInnerException As Exception)
    MyBase.New(vMessage, vInnerException)
  End Sub

End Class
End Namespace
