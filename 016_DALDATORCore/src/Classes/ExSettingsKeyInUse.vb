' A duplicate settings-key error built on ExErrorProgramingException, whose constructor here
' receives an exception rather than a string.
Namespace Classes

  <DebuggerNonUserCode> Public Class ExSettingsKeyInUse : Inherits ExErrorProgramingException : Implements INTERFACEs.IException

#Region " -=< Construction >= "

    'Returns a ExSettingsKeyInUse instance.
    Public Sub New(vKey As String, vSettingsBaseClass As INTERFACEs.IBaseClass)
      ' The key and the owner's ClassName are formatted into a new inner Exception, so key "Main"
      ' gives "The settings key 'Main' is already in use...". A null owner raises
      ' NullReferenceException here.
      MyBase.New(New Exception(String.Format("The settings key '{0}' is already in use. Please use another settings key for '{1}'", vKey, vSettingsBaseClass.ClassName)))
    End Sub

    'Returns a ExSettingsKeyInUse instance.
    Public Sub New(vInException As Exception)
      MyBase.New(vInException)
    End Sub

#End Region

  End Class

End Namespace
