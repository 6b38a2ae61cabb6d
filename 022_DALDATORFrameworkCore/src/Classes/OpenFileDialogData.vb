' Open-dialog settings: the shared FileDialogData values plus a multiselect flag. All constructors
' end in the full-argument one, which passes the shared values to the base constructor.
Namespace Classes
	<System.Diagnostics.DebuggerNonUserCode()> _
	<System.Diagnostics.DebuggerDisplay("{ToString}")> _
		Public Class OpenFileDialogData
		Inherits FileDialogData


		''' <summary>
		''' Holds the flag as its string form; Multiselect converts it back to Boolean on read.
		''' </summary>
		Private _multiselect As String

		Public Sub New()
			' Takes its defaults from a fresh SaveFileDialogData: current directory and all-files
			' filter.
			MyClass.New(New SaveFileDialogData, False)
		End Sub

		Public Sub New(ByVal dialogData As FileDialogData, Optional ByVal multiSelect As Boolean = False)
			MyClass.New(dialogData.InitialDirectory, dialogData.Filter, dialogData.FilterIndex, dialogData.Title, dialogData.Owner, multiSelect)
		End Sub

		Public Sub New(ByVal initialDirectory As String, Optional ByVal filter As String = _constFilter, Optional ByVal filterIndex As UInt32 = Nothing, Optional ByVal title As String = Nothing, Optional ByVal owner As System.Windows.Forms.IWin32Window = Nothing, Optional ByVal multiSelect As Boolean = False)
			MyBase.New(initialDirectory, filter, filterIndex, title, owner)
			_multiselect = CStr(multiSelect)
		End Sub

		Public Sub SetMultiselect(ByVal value As Boolean)
			_multiselect = CStr(value)
		End Sub

		Public Property Multiselect() As Boolean
			Get
				Return CType(_multiselect, Boolean)
			End Get
			Set(ByVal value As Boolean)
				SetMultiselect(value)
			End Set
		End Property

	End Class
End Namespace
