' Exception for a settings key already in use; its message names the key and the class's
' ClassName, wrapped in an inner Exception.
Namespace Classes
	<DebuggerNonUserCodeAttribute()> _
	Public Class ExSettingsKeyInUse
		Inherits ExErrorProgramingException
		Implements INTERFACEs.IException

		Public Sub New(ByVal vKey As String, ByVal vSettingsBaseClass As INTERFACEs.IBaseClass)
			MyBase.New(New Exception(String.Format("The settings key '{0}' is already in use. Please use another settings key for '{1}'", vKey, vSettingsBaseClass.ClassName)))
		End Sub
		Public Sub New(ByVal vInException As Exception)
			MyBase.New(vInException)
		End Sub
	End Class
End Namespace
