Imports DALDATOR.Framework.Core.INTERFACEs

Namespace Classes
''' <summary>
''' Names DALDATORBaseClassEx in the message. The type overload needs a non-Nothing type.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
Public Class ExNullBaseClassExException
  Inherits ExNullParamException
  Implements IException

  Public Sub New()
    MyBase.New("DALDATORBaseClassEx")
  End Sub

  Public Sub New(vClassName As String)
    MyBase.New(vClassName)
  End Sub

  Public Sub New(ByVal vContainerType As System.Type)
    MyBase.New("DALDATORBaseClassEx" & " for " & vContainerType.ToString)
  End Sub
End Class
End Namespace
