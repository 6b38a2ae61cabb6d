' Exception for a failing event call; its message quotes the event name and says the code must
' stop, and it can wrap the inner cause.
Namespace Classes
	<DebuggerNonUserCodeAttribute()> _
	Public Class ExOnEventException
		Inherits Exception
		Implements INTERFACEs.IException

		Public Sub New(ByVal vEventName As String)
			MyBase.New(String.Format("Program called '{0}', which causes an error. Code must be interrupted.", vEventName))
		End Sub


		Public Sub New(ByVal vEventName As String, ByVal vInnerException As Exception)
			MyBase.New(String.Format("Program called '{0}', which causes an error. Code must be interrupted.", vEventName), vInnerException)
		End Sub
	End Class
End Namespace
