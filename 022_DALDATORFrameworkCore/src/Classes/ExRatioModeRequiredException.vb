' Exception raised when the pyrometer is not in ratio temperature mode, with an optional custom
' message.
Namespace Classes
	<DebuggerNonUserCodeAttribute()> _
	Public Class ExRatioModeRequiredException
		Inherits System.Exception
		Implements INTERFACEs.IException

		Public Sub New()
			MyBase.New("Pyrometer operation mode is not set to ratio temperature mode")
		End Sub

		Public Sub New(ByVal vMessage As String)
			MyBase.New(vMessage)
		End Sub

	End Class
End Namespace
